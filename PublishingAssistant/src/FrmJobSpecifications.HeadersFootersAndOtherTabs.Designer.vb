Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Me.ppHyphenateAfterFirst.Location = New System.Drawing.Point(268, 96)
        Me.ppHyphenateAfterFirst.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHyphenateAfterFirst.Name = "ppHyphenateAfterFirst"
        Me.ppHyphenateAfterFirst.Size = New System.Drawing.Size(204, 25)
        Me.ppHyphenateAfterFirst.TabIndex = 14
        '
        'LinkLabelppHyphenateAfterFirst
        '
        Me.LinkLabelppHyphenateAfterFirst.AutoSize = True
        Me.LinkLabelppHyphenateAfterFirst.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppHyphenateAfterFirst.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppHyphenateAfterFirst.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppHyphenateAfterFirst.Location = New System.Drawing.Point(24, 101)
        Me.LinkLabelppHyphenateAfterFirst.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppHyphenateAfterFirst.Name = "LinkLabelppHyphenateAfterFirst"
        Me.LinkLabelppHyphenateAfterFirst.Size = New System.Drawing.Size(116, 17)
        Me.LinkLabelppHyphenateAfterFirst.TabIndex = 206
        Me.LinkLabelppHyphenateAfterFirst.TabStop = True
        Me.LinkLabelppHyphenateAfterFirst.Text = "After First - letters"
        '
        'LinkLabelppHyphenationZone
        '
        Me.LinkLabelppHyphenationZone.AutoSize = True
        Me.LinkLabelppHyphenationZone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppHyphenationZone.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppHyphenationZone.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppHyphenationZone.Location = New System.Drawing.Point(520, 30)
        Me.LinkLabelppHyphenationZone.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppHyphenationZone.Name = "LinkLabelppHyphenationZone"
        Me.LinkLabelppHyphenationZone.Size = New System.Drawing.Size(121, 17)
        Me.LinkLabelppHyphenationZone.TabIndex = 204
        Me.LinkLabelppHyphenationZone.TabStop = True
        Me.LinkLabelppHyphenationZone.Text = "Hyphenation Zone"
        '
        'ppHyphenateWordsWithAtLeast
        '
        Me.ppHyphenateWordsWithAtLeast.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHyphenateWordsWithAtLeast.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHyphenateWordsWithAtLeast.FormattingEnabled = True
        Me.ppHyphenateWordsWithAtLeast.Location = New System.Drawing.Point(268, 60)
        Me.ppHyphenateWordsWithAtLeast.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHyphenateWordsWithAtLeast.Name = "ppHyphenateWordsWithAtLeast"
        Me.ppHyphenateWordsWithAtLeast.Size = New System.Drawing.Size(204, 25)
        Me.ppHyphenateWordsWithAtLeast.TabIndex = 13
        '
        'LinkLabelppHyphenateWordsWithAtLeast
        '
        Me.LinkLabelppHyphenateWordsWithAtLeast.AutoSize = True
        Me.LinkLabelppHyphenateWordsWithAtLeast.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppHyphenateWordsWithAtLeast.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppHyphenateWordsWithAtLeast.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppHyphenateWordsWithAtLeast.Location = New System.Drawing.Point(24, 65)
        Me.LinkLabelppHyphenateWordsWithAtLeast.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabelppHyphenateWordsWithAtLeast.Name = "LinkLabelppHyphenateWordsWithAtLeast"
        Me.LinkLabelppHyphenateWordsWithAtLeast.Size = New System.Drawing.Size(180, 17)
        Me.LinkLabelppHyphenateWordsWithAtLeast.TabIndex = 202
        Me.LinkLabelppHyphenateWordsWithAtLeast.TabStop = True
        Me.LinkLabelppHyphenateWordsWithAtLeast.Text = "Words with at Least - letters"
        '
        'ppHyphenation
        '
        Me.ppHyphenation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHyphenation.DropDownWidth = 250
        Me.ppHyphenation.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppHyphenation.FormattingEnabled = True
        Me.ppHyphenation.Location = New System.Drawing.Point(268, 25)
        Me.ppHyphenation.Margin = New System.Windows.Forms.Padding(4)
        Me.ppHyphenation.Name = "ppHyphenation"
        Me.ppHyphenation.Size = New System.Drawing.Size(204, 25)
        Me.ppHyphenation.TabIndex = 12
        '
        'LabelppHyphenation
        '
        Me.LabelppHyphenation.AutoSize = True
        Me.LabelppHyphenation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppHyphenation.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppHyphenation.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppHyphenation.Location = New System.Drawing.Point(24, 30)
        Me.LabelppHyphenation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppHyphenation.Name = "LabelppHyphenation"
        Me.LabelppHyphenation.Size = New System.Drawing.Size(150, 17)
        Me.LabelppHyphenation.TabIndex = 200
        Me.LabelppHyphenation.TabStop = True
        Me.LabelppHyphenation.Text = "Hyphenation Language"
        '
        'GroupBoxGlyph_Scaling
        '
        Me.GroupBoxGlyph_Scaling.Controls.Add(Me.ppSpacingGlyphScaleStretch)
        Me.GroupBoxGlyph_Scaling.Controls.Add(Me.LabelppSpacingGlyphScaleStretch)
        Me.GroupBoxGlyph_Scaling.Controls.Add(Me.ppSpacingGlyphScaleBasic)
        Me.GroupBoxGlyph_Scaling.Controls.Add(Me.LabelppSpacingGlyphScaleSquash)
        Me.GroupBoxGlyph_Scaling.Controls.Add(Me.ppSpacingGlyphScaleSquash)
        Me.GroupBoxGlyph_Scaling.Controls.Add(Me.LabelppSpacingGlyphScaleBasic)
        Me.GroupBoxGlyph_Scaling.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxGlyph_Scaling.Location = New System.Drawing.Point(505, 25)
        Me.GroupBoxGlyph_Scaling.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxGlyph_Scaling.Name = "GroupBoxGlyph_Scaling"
        Me.GroupBoxGlyph_Scaling.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxGlyph_Scaling.Size = New System.Drawing.Size(496, 142)
        Me.GroupBoxGlyph_Scaling.TabIndex = 1
        Me.GroupBoxGlyph_Scaling.TabStop = False
        Me.GroupBoxGlyph_Scaling.Text = "Glyph Scaling"
        '
        'ppSpacingGlyphScaleStretch
        '
        Me.ppSpacingGlyphScaleStretch.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppSpacingGlyphScaleStretch.Location = New System.Drawing.Point(268, 98)
        Me.ppSpacingGlyphScaleStretch.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingGlyphScaleStretch.Name = "ppSpacingGlyphScaleStretch"
        Me.ppSpacingGlyphScaleStretch.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingGlyphScaleStretch.TabIndex = 5
        Me.ppSpacingGlyphScaleStretch.WordWrap = False
        '
        'LabelppSpacingGlyphScaleStretch
        '
        Me.LabelppSpacingGlyphScaleStretch.AutoSize = True
        Me.LabelppSpacingGlyphScaleStretch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingGlyphScaleStretch.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingGlyphScaleStretch.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingGlyphScaleStretch.Location = New System.Drawing.Point(24, 103)
        Me.LabelppSpacingGlyphScaleStretch.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingGlyphScaleStretch.Name = "LabelppSpacingGlyphScaleStretch"
        Me.LabelppSpacingGlyphScaleStretch.Size = New System.Drawing.Size(85, 17)
        Me.LabelppSpacingGlyphScaleStretch.TabIndex = 191
        Me.LabelppSpacingGlyphScaleStretch.TabStop = True
        Me.LabelppSpacingGlyphScaleStretch.Text = "Maximum %"
        '
        'ppSpacingGlyphScaleBasic
        '
        Me.ppSpacingGlyphScaleBasic.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppSpacingGlyphScaleBasic.Location = New System.Drawing.Point(268, 31)
        Me.ppSpacingGlyphScaleBasic.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingGlyphScaleBasic.Name = "ppSpacingGlyphScaleBasic"
        Me.ppSpacingGlyphScaleBasic.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingGlyphScaleBasic.TabIndex = 3
        Me.ppSpacingGlyphScaleBasic.WordWrap = False
        '
        'LabelppSpacingGlyphScaleSquash
        '
        Me.LabelppSpacingGlyphScaleSquash.AutoSize = True
        Me.LabelppSpacingGlyphScaleSquash.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingGlyphScaleSquash.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingGlyphScaleSquash.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingGlyphScaleSquash.Location = New System.Drawing.Point(24, 70)
        Me.LabelppSpacingGlyphScaleSquash.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingGlyphScaleSquash.Name = "LabelppSpacingGlyphScaleSquash"
        Me.LabelppSpacingGlyphScaleSquash.Size = New System.Drawing.Size(80, 17)
        Me.LabelppSpacingGlyphScaleSquash.TabIndex = 189
        Me.LabelppSpacingGlyphScaleSquash.TabStop = True
        Me.LabelppSpacingGlyphScaleSquash.Text = "Minimum %"
        '
        'ppSpacingGlyphScaleSquash
        '
        Me.ppSpacingGlyphScaleSquash.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppSpacingGlyphScaleSquash.Location = New System.Drawing.Point(268, 65)
        Me.ppSpacingGlyphScaleSquash.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingGlyphScaleSquash.Name = "ppSpacingGlyphScaleSquash"
        Me.ppSpacingGlyphScaleSquash.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingGlyphScaleSquash.TabIndex = 4
        Me.ppSpacingGlyphScaleSquash.WordWrap = False
        '
        'LabelppSpacingGlyphScaleBasic
        '
        Me.LabelppSpacingGlyphScaleBasic.AutoSize = True
        Me.LabelppSpacingGlyphScaleBasic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingGlyphScaleBasic.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingGlyphScaleBasic.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingGlyphScaleBasic.Location = New System.Drawing.Point(24, 36)
        Me.LabelppSpacingGlyphScaleBasic.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingGlyphScaleBasic.Name = "LabelppSpacingGlyphScaleBasic"
        Me.LabelppSpacingGlyphScaleBasic.Size = New System.Drawing.Size(131, 17)
        Me.LabelppSpacingGlyphScaleBasic.TabIndex = 185
        Me.LabelppSpacingGlyphScaleBasic.TabStop = True
        Me.LabelppSpacingGlyphScaleBasic.Text = "Desired (Optimal) %"
        '
        'GroupBoxBetween_Letters
        '
        Me.GroupBoxBetween_Letters.Controls.Add(Me.ppSpacingLetterStretch)
        Me.GroupBoxBetween_Letters.Controls.Add(Me.LabelppSpacingLetterStretch)
        Me.GroupBoxBetween_Letters.Controls.Add(Me.ppSpacingLetterBasic)
        Me.GroupBoxBetween_Letters.Controls.Add(Me.LabelppSpacingLetterSquash)
        Me.GroupBoxBetween_Letters.Controls.Add(Me.ppSpacingLetterSquash)
        Me.GroupBoxBetween_Letters.Controls.Add(Me.LabelppSpacingLetterBasic)
        Me.GroupBoxBetween_Letters.Controls.Add(Me.ppKern)
        Me.GroupBoxBetween_Letters.Controls.Add(Me.LabelppKern)
        Me.GroupBoxBetween_Letters.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxBetween_Letters.Location = New System.Drawing.Point(9, 199)
        Me.GroupBoxBetween_Letters.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBoxBetween_Letters.Name = "GroupBoxBetween_Letters"
        Me.GroupBoxBetween_Letters.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBoxBetween_Letters.Size = New System.Drawing.Size(496, 180)
        Me.GroupBoxBetween_Letters.TabIndex = 2
        Me.GroupBoxBetween_Letters.TabStop = False
        Me.GroupBoxBetween_Letters.Text = "Between Letters"
        '
        'ppSpacingLetterStretch
        '
        Me.ppSpacingLetterStretch.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppSpacingLetterStretch.Location = New System.Drawing.Point(268, 98)
        Me.ppSpacingLetterStretch.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingLetterStretch.Name = "ppSpacingLetterStretch"
        Me.ppSpacingLetterStretch.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingLetterStretch.TabIndex = 8
        Me.ppSpacingLetterStretch.WordWrap = False
        '
        'LabelppSpacingLetterStretch
        '
        Me.LabelppSpacingLetterStretch.AutoSize = True
        Me.LabelppSpacingLetterStretch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingLetterStretch.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingLetterStretch.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingLetterStretch.Location = New System.Drawing.Point(24, 103)
        Me.LabelppSpacingLetterStretch.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingLetterStretch.Name = "LabelppSpacingLetterStretch"
        Me.LabelppSpacingLetterStretch.Size = New System.Drawing.Size(85, 17)
        Me.LabelppSpacingLetterStretch.TabIndex = 191
        Me.LabelppSpacingLetterStretch.TabStop = True
        Me.LabelppSpacingLetterStretch.Text = "Maximum %"
        '
        'ppSpacingLetterBasic
        '
        Me.ppSpacingLetterBasic.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppSpacingLetterBasic.Location = New System.Drawing.Point(268, 31)
        Me.ppSpacingLetterBasic.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingLetterBasic.Name = "ppSpacingLetterBasic"
        Me.ppSpacingLetterBasic.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingLetterBasic.TabIndex = 6
        Me.ppSpacingLetterBasic.WordWrap = False
        '
        'LabelppSpacingLetterSquash
        '
        Me.LabelppSpacingLetterSquash.AutoSize = True
        Me.LabelppSpacingLetterSquash.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingLetterSquash.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingLetterSquash.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingLetterSquash.Location = New System.Drawing.Point(24, 70)
        Me.LabelppSpacingLetterSquash.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingLetterSquash.Name = "LabelppSpacingLetterSquash"
        Me.LabelppSpacingLetterSquash.Size = New System.Drawing.Size(80, 17)
        Me.LabelppSpacingLetterSquash.TabIndex = 189
        Me.LabelppSpacingLetterSquash.TabStop = True
        Me.LabelppSpacingLetterSquash.Text = "Minimum %"
        '
        'ppSpacingLetterSquash
        '
        Me.ppSpacingLetterSquash.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppSpacingLetterSquash.Location = New System.Drawing.Point(268, 65)
        Me.ppSpacingLetterSquash.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingLetterSquash.Name = "ppSpacingLetterSquash"
        Me.ppSpacingLetterSquash.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingLetterSquash.TabIndex = 7
        Me.ppSpacingLetterSquash.WordWrap = False
        '
        'LabelppSpacingLetterBasic
        '
        Me.LabelppSpacingLetterBasic.AutoSize = True
        Me.LabelppSpacingLetterBasic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingLetterBasic.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingLetterBasic.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingLetterBasic.Location = New System.Drawing.Point(24, 36)
        Me.LabelppSpacingLetterBasic.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingLetterBasic.Name = "LabelppSpacingLetterBasic"
        Me.LabelppSpacingLetterBasic.Size = New System.Drawing.Size(131, 17)
        Me.LabelppSpacingLetterBasic.TabIndex = 185
        Me.LabelppSpacingLetterBasic.TabStop = True
        Me.LabelppSpacingLetterBasic.Text = "Desired (Optimal) %"
        '
        'ppKern
        '
        Me.ppKern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppKern.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppKern.FormattingEnabled = True
        Me.ppKern.Location = New System.Drawing.Point(268, 132)
        Me.ppKern.Margin = New System.Windows.Forms.Padding(4)
        Me.ppKern.Name = "ppKern"
        Me.ppKern.Size = New System.Drawing.Size(104, 25)
        Me.ppKern.TabIndex = 9
        '
        'LabelppKern
        '
        Me.LabelppKern.AutoSize = True
        Me.LabelppKern.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppKern.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppKern.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppKern.Location = New System.Drawing.Point(25, 135)
        Me.LabelppKern.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppKern.Name = "LabelppKern"
        Me.LabelppKern.Size = New System.Drawing.Size(54, 17)
        Me.LabelppKern.TabIndex = 184
        Me.LabelppKern.TabStop = True
        Me.LabelppKern.Text = "Kerning"
        '
        'GroupBetween_Words
        '
        Me.GroupBetween_Words.Controls.Add(Me.ppSpacingWordStretch)
        Me.GroupBetween_Words.Controls.Add(Me.LabelppSpacingWordStretch)
        Me.GroupBetween_Words.Controls.Add(Me.ppSpacingWordBasic)
        Me.GroupBetween_Words.Controls.Add(Me.LabelppSpacingWordSquash)
        Me.GroupBetween_Words.Controls.Add(Me.ppSpacingWordSquash)
        Me.GroupBetween_Words.Controls.Add(Me.LabelppSpacingWordBasic)
        Me.GroupBetween_Words.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBetween_Words.Location = New System.Drawing.Point(9, 25)
        Me.GroupBetween_Words.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBetween_Words.Name = "GroupBetween_Words"
        Me.GroupBetween_Words.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBetween_Words.Size = New System.Drawing.Size(496, 142)
        Me.GroupBetween_Words.TabIndex = 0
        Me.GroupBetween_Words.TabStop = False
        Me.GroupBetween_Words.Text = "Between Words"
        '
        'ppSpacingWordStretch
        '
        Me.ppSpacingWordStretch.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppSpacingWordStretch.Location = New System.Drawing.Point(268, 98)
        Me.ppSpacingWordStretch.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingWordStretch.Name = "ppSpacingWordStretch"
        Me.ppSpacingWordStretch.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingWordStretch.TabIndex = 2
        Me.ppSpacingWordStretch.WordWrap = False
        '
        'LabelppSpacingWordStretch
        '
        Me.LabelppSpacingWordStretch.AutoSize = True
        Me.LabelppSpacingWordStretch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingWordStretch.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingWordStretch.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingWordStretch.Location = New System.Drawing.Point(24, 103)
        Me.LabelppSpacingWordStretch.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingWordStretch.Name = "LabelppSpacingWordStretch"
        Me.LabelppSpacingWordStretch.Size = New System.Drawing.Size(85, 17)
        Me.LabelppSpacingWordStretch.TabIndex = 191
        Me.LabelppSpacingWordStretch.TabStop = True
        Me.LabelppSpacingWordStretch.Text = "Maximum %"
        '
        'ppSpacingWordBasic
        '
        Me.ppSpacingWordBasic.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppSpacingWordBasic.Location = New System.Drawing.Point(268, 31)
        Me.ppSpacingWordBasic.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingWordBasic.Name = "ppSpacingWordBasic"
        Me.ppSpacingWordBasic.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingWordBasic.TabIndex = 0
        Me.ppSpacingWordBasic.WordWrap = False
        '
        'LabelppSpacingWordSquash
        '
        Me.LabelppSpacingWordSquash.AutoSize = True
        Me.LabelppSpacingWordSquash.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingWordSquash.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingWordSquash.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingWordSquash.Location = New System.Drawing.Point(24, 70)
        Me.LabelppSpacingWordSquash.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingWordSquash.Name = "LabelppSpacingWordSquash"
        Me.LabelppSpacingWordSquash.Size = New System.Drawing.Size(80, 17)
        Me.LabelppSpacingWordSquash.TabIndex = 189
        Me.LabelppSpacingWordSquash.TabStop = True
        Me.LabelppSpacingWordSquash.Text = "Minimum %"
        '
        'ppSpacingWordSquash
        '
        Me.ppSpacingWordSquash.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ppSpacingWordSquash.Location = New System.Drawing.Point(268, 65)
        Me.ppSpacingWordSquash.Margin = New System.Windows.Forms.Padding(4)
        Me.ppSpacingWordSquash.Name = "ppSpacingWordSquash"
        Me.ppSpacingWordSquash.Size = New System.Drawing.Size(204, 25)
        Me.ppSpacingWordSquash.TabIndex = 1
        Me.ppSpacingWordSquash.WordWrap = False
        '
        'LabelppSpacingWordBasic
        '
        Me.LabelppSpacingWordBasic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppSpacingWordBasic.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppSpacingWordBasic.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppSpacingWordBasic.Location = New System.Drawing.Point(24, 36)
        Me.LabelppSpacingWordBasic.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppSpacingWordBasic.Name = "LabelppSpacingWordBasic"
        Me.LabelppSpacingWordBasic.Size = New System.Drawing.Size(219, 16)
        Me.LabelppSpacingWordBasic.TabIndex = 185
        Me.LabelppSpacingWordBasic.TabStop = True
        Me.LabelppSpacingWordBasic.Text = "Desired (Optimal) %"
        '
        'TabPageHeadersFooters
        '
        Me.TabPageHeadersFooters.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageHeadersFooters.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPageHeadersFooters.Controls.Add(Me.GroupBoxRunningHeaderFooter)
        Me.TabPageHeadersFooters.Location = New System.Drawing.Point(4, 26)
        Me.TabPageHeadersFooters.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageHeadersFooters.Name = "TabPageHeadersFooters"
        Me.TabPageHeadersFooters.Size = New System.Drawing.Size(1011, 646)
        Me.TabPageHeadersFooters.TabIndex = 5
        Me.TabPageHeadersFooters.Text = "Headers/Footers"
        '
        'GroupBoxRunningHeaderFooter
        '
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppPageNumberScriptName)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppRunningHeaderNonConsecutiveSeparatorVerseOnly)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelppPageNumberScriptName)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppRunningHeaderSpaceBelow)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppHeaderReferenceHandling)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelppRunningHeaderReferenceHandling)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelHeaderRP)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppRunningHeaderNonConsecutiveSeparator)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppShowPageNumberFirstPage)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelppShowPageNumberFirstPage)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelHeaderInside)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppRunningHeaderConsecutiveSeparator)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppRunningHeaderChapterVerseSeparator)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppHeaderInsideRP)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppHeaderOutsideRP)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelppRunningHeaderChapterVerseSeparator)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppHeaderCenterRP)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelFooter)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelppRunningHeaderSpaceBelow)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelHeaderOutside)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelppFontRunningHeaderSize)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppFooterInside)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppFontRunningHeaderSize)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppFooterOutside)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelppRunningHeaderNonConsecutiveSeparator)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppFooterCenter)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelppRunningHeaderConsecutiveSeparator)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelHeaderCenter)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.LabelHeaderLP)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppHeaderOutsideLP)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppHeaderCenterLP)
        Me.GroupBoxRunningHeaderFooter.Controls.Add(Me.ppHeaderInsideLP)
        Me.GroupBoxRunningHeaderFooter.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxRunningHeaderFooter.Location = New System.Drawing.Point(12, 22)
        Me.GroupBoxRunningHeaderFooter.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxRunningHeaderFooter.Name = "GroupBoxRunningHeaderFooter"
        Me.GroupBoxRunningHeaderFooter.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxRunningHeaderFooter.Size = New System.Drawing.Size(981, 348)
        Me.GroupBoxRunningHeaderFooter.TabIndex = 0
        Me.GroupBoxRunningHeaderFooter.TabStop = False
        Me.GroupBoxRunningHeaderFooter.Text = "Running Header/Footer"
        '
        'ppPageNumberScriptName
        '
        Me.ppPageNumberScriptName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppPageNumberScriptName.DropDownWidth = 300
        Me.ppPageNumberScriptName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppPageNumberScriptName.FormattingEnabled = True
        Me.ppPageNumberScriptName.Location = New System.Drawing.Point(277, 198)
        Me.ppPageNumberScriptName.Margin = New System.Windows.Forms.Padding(4)
        Me.ppPageNumberScriptName.Name = "ppPageNumberScriptName"
        Me.ppPageNumberScriptName.Size = New System.Drawing.Size(204, 25)
        Me.ppPageNumberScriptName.TabIndex = 16
        '
        'ppRunningHeaderNonConsecutiveSeparatorVerseOnly
        '
        Me.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Location = New System.Drawing.Point(763, 198)
        Me.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Margin = New System.Windows.Forms.Padding(5)
        Me.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Name = "ppRunningHeaderNonConsecutiveSeparatorVerseOnly"
        Me.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.Size = New System.Drawing.Size(201, 25)
        Me.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.TabIndex = 20
        Me.ppRunningHeaderNonConsecutiveSeparatorVerseOnly.WordWrap = False
        '
        'LabelppPageNumberScriptName
        '
        Me.LabelppPageNumberScriptName.AutoSize = True
        Me.LabelppPageNumberScriptName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppPageNumberScriptName.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppPageNumberScriptName.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppPageNumberScriptName.Location = New System.Drawing.Point(15, 202)
        Me.LabelppPageNumberScriptName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelppPageNumberScriptName.Name = "LabelppPageNumberScriptName"
        Me.LabelppPageNumberScriptName.Size = New System.Drawing.Size(130, 17)
        Me.LabelppPageNumberScriptName.TabIndex = 1000
        Me.LabelppPageNumberScriptName.TabStop = True
        Me.LabelppPageNumberScriptName.Text = "Page Number Script"
        '
        'LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly
        '
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.AutoSize = True
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Location = New System.Drawing.Point(501, 204)
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Name = "LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly"
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Size = New System.Drawing.Size(248, 17)
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.TabIndex = 999
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.TabStop = True
        Me.LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly.Text = "Non-consecutive ref sep - verse range?"
        '
        'ppRunningHeaderSpaceBelow
        '
        Me.ppRunningHeaderSpaceBelow.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppRunningHeaderSpaceBelow.Location = New System.Drawing.Point(763, 270)
        Me.ppRunningHeaderSpaceBelow.Margin = New System.Windows.Forms.Padding(5)
        Me.ppRunningHeaderSpaceBelow.Name = "ppRunningHeaderSpaceBelow"
        Me.ppRunningHeaderSpaceBelow.Size = New System.Drawing.Size(201, 25)
        Me.ppRunningHeaderSpaceBelow.TabIndex = 22
        Me.ppRunningHeaderSpaceBelow.WordWrap = False
        '
        'ppHeaderReferenceHandling
        '
        Me.ppHeaderReferenceHandling.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppHeaderReferenceHandling.DropDownWidth = 500
        Me.ppHeaderReferenceHandling.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHeaderReferenceHandling.FormattingEnabled = True
        Me.ppHeaderReferenceHandling.Location = New System.Drawing.Point(277, 164)
        Me.ppHeaderReferenceHandling.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppHeaderReferenceHandling.Name = "ppHeaderReferenceHandling"
        Me.ppHeaderReferenceHandling.Size = New System.Drawing.Size(687, 25)
        Me.ppHeaderReferenceHandling.TabIndex = 15
        '
        'LabelppRunningHeaderReferenceHandling
        '
        Me.LabelppRunningHeaderReferenceHandling.AutoSize = True
        Me.LabelppRunningHeaderReferenceHandling.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppRunningHeaderReferenceHandling.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppRunningHeaderReferenceHandling.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppRunningHeaderReferenceHandling.Location = New System.Drawing.Point(15, 167)
        Me.LabelppRunningHeaderReferenceHandling.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelppRunningHeaderReferenceHandling.Name = "LabelppRunningHeaderReferenceHandling"
        Me.LabelppRunningHeaderReferenceHandling.Size = New System.Drawing.Size(255, 17)
        Me.LabelppRunningHeaderReferenceHandling.TabIndex = 999
        Me.LabelppRunningHeaderReferenceHandling.TabStop = True
        Me.LabelppRunningHeaderReferenceHandling.Text = "When a page begins with a partial verse:"
        '
        'LabelHeaderRP
        '
        Me.LabelHeaderRP.AutoSize = True
        Me.LabelHeaderRP.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LabelHeaderRP.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelHeaderRP.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelHeaderRP.Location = New System.Drawing.Point(15, 75)
        Me.LabelHeaderRP.Name = "LabelHeaderRP"
        Me.LabelHeaderRP.Size = New System.Drawing.Size(109, 17)
        Me.LabelHeaderRP.TabIndex = 999
        Me.LabelHeaderRP.TabStop = True
        Me.LabelHeaderRP.Text = "Right Page Head"
        Me.LabelHeaderRP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ppRunningHeaderNonConsecutiveSeparator
        '
        Me.ppRunningHeaderNonConsecutiveSeparator.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppRunningHeaderNonConsecutiveSeparator.Location = New System.Drawing.Point(277, 306)
        Me.ppRunningHeaderNonConsecutiveSeparator.Margin = New System.Windows.Forms.Padding(5)
        Me.ppRunningHeaderNonConsecutiveSeparator.Name = "ppRunningHeaderNonConsecutiveSeparator"
        Me.ppRunningHeaderNonConsecutiveSeparator.Size = New System.Drawing.Size(204, 25)
        Me.ppRunningHeaderNonConsecutiveSeparator.TabIndex = 19
        Me.ppRunningHeaderNonConsecutiveSeparator.WordWrap = False
        '
        'ppShowPageNumberFirstPage
        '
        Me.ppShowPageNumberFirstPage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppShowPageNumberFirstPage.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppShowPageNumberFirstPage.FormattingEnabled = True
        Me.ppShowPageNumberFirstPage.Location = New System.Drawing.Point(763, 235)
        Me.ppShowPageNumberFirstPage.Margin = New System.Windows.Forms.Padding(5)
        Me.ppShowPageNumberFirstPage.Name = "ppShowPageNumberFirstPage"
        Me.ppShowPageNumberFirstPage.Size = New System.Drawing.Size(104, 25)
        Me.ppShowPageNumberFirstPage.TabIndex = 21
        '
        'LabelppShowPageNumberFirstPage
        '
        Me.LabelppShowPageNumberFirstPage.AutoSize = True
        Me.LabelppShowPageNumberFirstPage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppShowPageNumberFirstPage.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppShowPageNumberFirstPage.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppShowPageNumberFirstPage.Location = New System.Drawing.Point(501, 238)
        Me.LabelppShowPageNumberFirstPage.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelppShowPageNumberFirstPage.Name = "LabelppShowPageNumberFirstPage"
        Me.LabelppShowPageNumberFirstPage.Size = New System.Drawing.Size(219, 17)
        Me.LabelppShowPageNumberFirstPage.TabIndex = 999
        Me.LabelppShowPageNumberFirstPage.TabStop = True
        Me.LabelppShowPageNumberFirstPage.Text = "Show Page Number on First Page?"
        '
        'LabelHeaderInside
        '
        Me.LabelHeaderInside.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeaderInside.Location = New System.Drawing.Point(197, 10)
        Me.LabelHeaderInside.Name = "LabelHeaderInside"
        Me.LabelHeaderInside.Size = New System.Drawing.Size(211, 25)
        Me.LabelHeaderInside.TabIndex = 158
        Me.LabelHeaderInside.TabStop = True
        Me.LabelHeaderInside.Text = "Inside"
        Me.LabelHeaderInside.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ppRunningHeaderConsecutiveSeparator
        '
        Me.ppRunningHeaderConsecutiveSeparator.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppRunningHeaderConsecutiveSeparator.Location = New System.Drawing.Point(277, 271)
        Me.ppRunningHeaderConsecutiveSeparator.Margin = New System.Windows.Forms.Padding(5)
        Me.ppRunningHeaderConsecutiveSeparator.Name = "ppRunningHeaderConsecutiveSeparator"
        Me.ppRunningHeaderConsecutiveSeparator.Size = New System.Drawing.Size(204, 25)
        Me.ppRunningHeaderConsecutiveSeparator.TabIndex = 18
        Me.ppRunningHeaderConsecutiveSeparator.WordWrap = False
        '
        'ppRunningHeaderChapterVerseSeparator
        '
        Me.ppRunningHeaderChapterVerseSeparator.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppRunningHeaderChapterVerseSeparator.Location = New System.Drawing.Point(763, 305)
        Me.ppRunningHeaderChapterVerseSeparator.Margin = New System.Windows.Forms.Padding(5)
        Me.ppRunningHeaderChapterVerseSeparator.Name = "ppRunningHeaderChapterVerseSeparator"
        Me.ppRunningHeaderChapterVerseSeparator.Size = New System.Drawing.Size(199, 25)
        Me.ppRunningHeaderChapterVerseSeparator.TabIndex = 23
        Me.ppRunningHeaderChapterVerseSeparator.WordWrap = False
        '
        'ppHeaderInsideRP
        '
        Me.ppHeaderInsideRP.DropDownWidth = 400
        Me.ppHeaderInsideRP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHeaderInsideRP.FormattingEnabled = True
        Me.ppHeaderInsideRP.Location = New System.Drawing.Point(172, 70)
        Me.ppHeaderInsideRP.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppHeaderInsideRP.Name = "ppHeaderInsideRP"
        Me.ppHeaderInsideRP.Size = New System.Drawing.Size(263, 25)
        Me.ppHeaderInsideRP.TabIndex = 9
        '
        'ppHeaderOutsideRP
        '
        Me.ppHeaderOutsideRP.DropDownWidth = 400
        Me.ppHeaderOutsideRP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHeaderOutsideRP.FormattingEnabled = True
        Me.ppHeaderOutsideRP.Location = New System.Drawing.Point(701, 70)
        Me.ppHeaderOutsideRP.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppHeaderOutsideRP.Name = "ppHeaderOutsideRP"
        Me.ppHeaderOutsideRP.Size = New System.Drawing.Size(263, 25)
        Me.ppHeaderOutsideRP.TabIndex = 11
        '
        'LabelppRunningHeaderChapterVerseSeparator
        '
        Me.LabelppRunningHeaderChapterVerseSeparator.AutoSize = True
        Me.LabelppRunningHeaderChapterVerseSeparator.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppRunningHeaderChapterVerseSeparator.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppRunningHeaderChapterVerseSeparator.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppRunningHeaderChapterVerseSeparator.Location = New System.Drawing.Point(501, 310)
        Me.LabelppRunningHeaderChapterVerseSeparator.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelppRunningHeaderChapterVerseSeparator.Name = "LabelppRunningHeaderChapterVerseSeparator"
        Me.LabelppRunningHeaderChapterVerseSeparator.Size = New System.Drawing.Size(165, 17)
        Me.LabelppRunningHeaderChapterVerseSeparator.TabIndex = 999
        Me.LabelppRunningHeaderChapterVerseSeparator.TabStop = True
        Me.LabelppRunningHeaderChapterVerseSeparator.Text = "Chapter Verse Separator?"
        '
        'ppHeaderCenterRP
        '
        Me.ppHeaderCenterRP.DropDownWidth = 400
        Me.ppHeaderCenterRP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHeaderCenterRP.FormattingEnabled = True
        Me.ppHeaderCenterRP.Location = New System.Drawing.Point(437, 70)
        Me.ppHeaderCenterRP.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppHeaderCenterRP.Name = "ppHeaderCenterRP"
        Me.ppHeaderCenterRP.Size = New System.Drawing.Size(263, 25)
        Me.ppHeaderCenterRP.TabIndex = 10
        '
        'LabelFooter
        '
        Me.LabelFooter.AutoSize = True
        Me.LabelFooter.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LabelFooter.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelFooter.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelFooter.Location = New System.Drawing.Point(15, 110)
        Me.LabelFooter.Name = "LabelFooter"
        Me.LabelFooter.Size = New System.Drawing.Size(48, 17)
        Me.LabelFooter.TabIndex = 999
        Me.LabelFooter.TabStop = True
        Me.LabelFooter.Text = "Footer"
        Me.LabelFooter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelppRunningHeaderSpaceBelow
        '
        Me.LabelppRunningHeaderSpaceBelow.AutoSize = True
        Me.LabelppRunningHeaderSpaceBelow.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppRunningHeaderSpaceBelow.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppRunningHeaderSpaceBelow.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppRunningHeaderSpaceBelow.Location = New System.Drawing.Point(501, 274)
        Me.LabelppRunningHeaderSpaceBelow.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelppRunningHeaderSpaceBelow.Name = "LabelppRunningHeaderSpaceBelow"
        Me.LabelppRunningHeaderSpaceBelow.Size = New System.Drawing.Size(207, 17)
        Me.LabelppRunningHeaderSpaceBelow.TabIndex = 999
        Me.LabelppRunningHeaderSpaceBelow.TabStop = True
        Me.LabelppRunningHeaderSpaceBelow.Text = "Space Between Header and Text"
        '
        'LabelHeaderOutside
        '
        Me.LabelHeaderOutside.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeaderOutside.Location = New System.Drawing.Point(701, 10)
        Me.LabelHeaderOutside.Name = "LabelHeaderOutside"
        Me.LabelHeaderOutside.Size = New System.Drawing.Size(261, 25)
        Me.LabelHeaderOutside.TabIndex = 154
        Me.LabelHeaderOutside.TabStop = True
        Me.LabelHeaderOutside.Text = "Outside"
        Me.LabelHeaderOutside.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LabelppFontRunningHeaderSize
        '
        Me.LabelppFontRunningHeaderSize.AutoSize = True
        Me.LabelppFontRunningHeaderSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppFontRunningHeaderSize.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppFontRunningHeaderSize.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppFontRunningHeaderSize.Location = New System.Drawing.Point(15, 238)
        Me.LabelppFontRunningHeaderSize.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelppFontRunningHeaderSize.Name = "LabelppFontRunningHeaderSize"
        Me.LabelppFontRunningHeaderSize.Size = New System.Drawing.Size(63, 17)
        Me.LabelppFontRunningHeaderSize.TabIndex = 999
        Me.LabelppFontRunningHeaderSize.TabStop = True
        Me.LabelppFontRunningHeaderSize.Text = "Font Size"
        '
        'ppFooterInside
        '
        Me.ppFooterInside.DropDownWidth = 400
        Me.ppFooterInside.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFooterInside.FormattingEnabled = True
        Me.ppFooterInside.Location = New System.Drawing.Point(172, 103)
        Me.ppFooterInside.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppFooterInside.Name = "ppFooterInside"
        Me.ppFooterInside.Size = New System.Drawing.Size(263, 25)
        Me.ppFooterInside.TabIndex = 12
        '
        'ppFontRunningHeaderSize
        '
        Me.ppFontRunningHeaderSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFontRunningHeaderSize.Location = New System.Drawing.Point(277, 235)
        Me.ppFontRunningHeaderSize.Margin = New System.Windows.Forms.Padding(5)
        Me.ppFontRunningHeaderSize.Name = "ppFontRunningHeaderSize"
        Me.ppFontRunningHeaderSize.Size = New System.Drawing.Size(204, 25)
        Me.ppFontRunningHeaderSize.TabIndex = 17
        Me.ppFontRunningHeaderSize.WordWrap = False
        '
        'ppFooterOutside
        '
        Me.ppFooterOutside.DropDownWidth = 400
        Me.ppFooterOutside.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFooterOutside.FormattingEnabled = True
        Me.ppFooterOutside.Location = New System.Drawing.Point(701, 103)
        Me.ppFooterOutside.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppFooterOutside.Name = "ppFooterOutside"
        Me.ppFooterOutside.Size = New System.Drawing.Size(263, 25)
        Me.ppFooterOutside.TabIndex = 14
        '
        'LabelppRunningHeaderNonConsecutiveSeparator
        '
        Me.LabelppRunningHeaderNonConsecutiveSeparator.AutoSize = True
        Me.LabelppRunningHeaderNonConsecutiveSeparator.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppRunningHeaderNonConsecutiveSeparator.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppRunningHeaderNonConsecutiveSeparator.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppRunningHeaderNonConsecutiveSeparator.Location = New System.Drawing.Point(15, 310)
        Me.LabelppRunningHeaderNonConsecutiveSeparator.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelppRunningHeaderNonConsecutiveSeparator.Name = "LabelppRunningHeaderNonConsecutiveSeparator"
        Me.LabelppRunningHeaderNonConsecutiveSeparator.Size = New System.Drawing.Size(245, 17)
        Me.LabelppRunningHeaderNonConsecutiveSeparator.TabIndex = 999
        Me.LabelppRunningHeaderNonConsecutiveSeparator.TabStop = True
        Me.LabelppRunningHeaderNonConsecutiveSeparator.Text = "Non-consecutive ref sep - chap range?"
        '
        'ppFooterCenter
        '
        Me.ppFooterCenter.DropDownWidth = 400
        Me.ppFooterCenter.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppFooterCenter.FormattingEnabled = True
        Me.ppFooterCenter.Location = New System.Drawing.Point(437, 103)
        Me.ppFooterCenter.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppFooterCenter.Name = "ppFooterCenter"
        Me.ppFooterCenter.Size = New System.Drawing.Size(263, 25)
        Me.ppFooterCenter.TabIndex = 13
        '
        'LabelppRunningHeaderConsecutiveSeparator
        '
        Me.LabelppRunningHeaderConsecutiveSeparator.AutoSize = True
        Me.LabelppRunningHeaderConsecutiveSeparator.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelppRunningHeaderConsecutiveSeparator.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelppRunningHeaderConsecutiveSeparator.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelppRunningHeaderConsecutiveSeparator.Location = New System.Drawing.Point(15, 274)
        Me.LabelppRunningHeaderConsecutiveSeparator.Margin = New System.Windows.Forms.Padding(5)
        Me.LabelppRunningHeaderConsecutiveSeparator.Name = "LabelppRunningHeaderConsecutiveSeparator"
        Me.LabelppRunningHeaderConsecutiveSeparator.Size = New System.Drawing.Size(219, 17)
        Me.LabelppRunningHeaderConsecutiveSeparator.TabIndex = 999
        Me.LabelppRunningHeaderConsecutiveSeparator.TabStop = True
        Me.LabelppRunningHeaderConsecutiveSeparator.Text = "Consecutive Reference Separator?"
        '
        'LabelHeaderCenter
        '
        Me.LabelHeaderCenter.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeaderCenter.Location = New System.Drawing.Point(437, 10)
        Me.LabelHeaderCenter.Name = "LabelHeaderCenter"
        Me.LabelHeaderCenter.Size = New System.Drawing.Size(261, 25)
        Me.LabelHeaderCenter.TabIndex = 152
        Me.LabelHeaderCenter.TabStop = True
        Me.LabelHeaderCenter.Text = "Center"
        Me.LabelHeaderCenter.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LabelHeaderLP
        '
        Me.LabelHeaderLP.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.LabelHeaderLP.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LabelHeaderLP.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LabelHeaderLP.Location = New System.Drawing.Point(15, 41)
        Me.LabelHeaderLP.Name = "LabelHeaderLP"
        Me.LabelHeaderLP.Size = New System.Drawing.Size(131, 16)
        Me.LabelHeaderLP.TabIndex = 999
        Me.LabelHeaderLP.TabStop = True
        Me.LabelHeaderLP.Text = "Header"
        Me.LabelHeaderLP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ppHeaderOutsideLP
        '
        Me.ppHeaderOutsideLP.DropDownWidth = 400
        Me.ppHeaderOutsideLP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHeaderOutsideLP.FormattingEnabled = True
        Me.ppHeaderOutsideLP.Location = New System.Drawing.Point(701, 36)
        Me.ppHeaderOutsideLP.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppHeaderOutsideLP.Name = "ppHeaderOutsideLP"
        Me.ppHeaderOutsideLP.Size = New System.Drawing.Size(263, 25)
        Me.ppHeaderOutsideLP.TabIndex = 8
        '
        'ppHeaderCenterLP
        '
        Me.ppHeaderCenterLP.DropDownWidth = 400
        Me.ppHeaderCenterLP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHeaderCenterLP.FormattingEnabled = True
        Me.ppHeaderCenterLP.Location = New System.Drawing.Point(437, 36)
        Me.ppHeaderCenterLP.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppHeaderCenterLP.Name = "ppHeaderCenterLP"
        Me.ppHeaderCenterLP.Size = New System.Drawing.Size(263, 25)
        Me.ppHeaderCenterLP.TabIndex = 7
        '
        'ppHeaderInsideLP
        '
        Me.ppHeaderInsideLP.DropDownWidth = 400
        Me.ppHeaderInsideLP.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppHeaderInsideLP.FormattingEnabled = True
        Me.ppHeaderInsideLP.Location = New System.Drawing.Point(172, 36)
        Me.ppHeaderInsideLP.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ppHeaderInsideLP.Name = "ppHeaderInsideLP"
        Me.ppHeaderInsideLP.Size = New System.Drawing.Size(263, 25)
        Me.ppHeaderInsideLP.TabIndex = 6
        '
        'TabPageOther
        '
        Me.TabPageOther.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageOther.Controls.Add(Me.GroupBox7)
        Me.TabPageOther.Controls.Add(Me.GroupBox6)
        Me.TabPageOther.Controls.Add(Me.GroupBoxGlossary)
        Me.TabPageOther.Controls.Add(Me.GroupBoxFigs)
        Me.TabPageOther.Controls.Add(Me.GroupBoxTables)
        Me.TabPageOther.Controls.Add(Me.GroupBoxTypeface_Names)
        Me.TabPageOther.Location = New System.Drawing.Point(4, 26)
        Me.TabPageOther.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabPageOther.Name = "TabPageOther"
        Me.TabPageOther.Size = New System.Drawing.Size(1011, 646)
        Me.TabPageOther.TabIndex = 8
        Me.TabPageOther.Text = "Other"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.ppMarginalVersesHideInBody)
        Me.GroupBox7.Controls.Add(Me.ppMarginalVerses)
        Me.GroupBox7.Controls.Add(Me.ppMarginalVersesPoetryMarkers)
        Me.GroupBox7.Controls.Add(Me.LinkLabelppMarginalVersesPoetryMarkers)
        Me.GroupBox7.Controls.Add(Me.ppMarginalVersesToShow)
        Me.GroupBox7.Controls.Add(Me.LinkLabelppMarginalVersesToShow)
        Me.GroupBox7.Controls.Add(Me.LinkLabelppMarginalVersesTextMarker)
        Me.GroupBox7.Controls.Add(Me.ppMarginalVersesTextMarker)
        Me.GroupBox7.Controls.Add(Me.LinkLabelppMarginalVersesHideInBody)
        Me.GroupBox7.Controls.Add(Me.ppMarginalVersesOffset)
        Me.GroupBox7.Controls.Add(Me.LinkLabelppMarginalVersesOffset)
        Me.GroupBox7.Controls.Add(Me.ppMarginalVersesLocation)
        Me.GroupBox7.Controls.Add(Me.LinkLabelppMarginalVersesLocation)
        Me.GroupBox7.Controls.Add(Me.LinkLabelppMarginalVerses)
        Me.GroupBox7.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.GroupBox7.Location = New System.Drawing.Point(515, 338)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(481, 276)
        Me.GroupBox7.TabIndex = 11
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Marginal Text"
        '
        'ppMarginalVersesHideInBody
        '
        Me.ppMarginalVersesHideInBody.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppMarginalVersesHideInBody.DropDownWidth = 300
        Me.ppMarginalVersesHideInBody.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppMarginalVersesHideInBody.FormattingEnabled = True
        Me.ppMarginalVersesHideInBody.Location = New System.Drawing.Point(269, 162)
        Me.ppMarginalVersesHideInBody.Margin = New System.Windows.Forms.Padding(4)
        Me.ppMarginalVersesHideInBody.Name = "ppMarginalVersesHideInBody"
        Me.ppMarginalVersesHideInBody.Size = New System.Drawing.Size(187, 25)
        Me.ppMarginalVersesHideInBody.TabIndex = 19
        '
        'ppMarginalVerses
        '
        Me.ppMarginalVerses.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppMarginalVerses.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppMarginalVerses.FormattingEnabled = True
        Me.ppMarginalVerses.Location = New System.Drawing.Point(269, 28)
        Me.ppMarginalVerses.Margin = New System.Windows.Forms.Padding(4)
        Me.ppMarginalVerses.Name = "ppMarginalVerses"
        Me.ppMarginalVerses.Size = New System.Drawing.Size(187, 25)
        Me.ppMarginalVerses.TabIndex = 15
        '
        'ppMarginalVersesPoetryMarkers
        '
        Me.ppMarginalVersesPoetryMarkers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppMarginalVersesPoetryMarkers.DropDownWidth = 400
        Me.ppMarginalVersesPoetryMarkers.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ppMarginalVersesPoetryMarkers.FormattingEnabled = True
        Me.ppMarginalVersesPoetryMarkers.Location = New System.Drawing.Point(269, 196)
        Me.ppMarginalVersesPoetryMarkers.Margin = New System.Windows.Forms.Padding(4)
        Me.ppMarginalVersesPoetryMarkers.Name = "ppMarginalVersesPoetryMarkers"
        Me.ppMarginalVersesPoetryMarkers.Size = New System.Drawing.Size(187, 25)
        Me.ppMarginalVersesPoetryMarkers.TabIndex = 20
        '
        'LinkLabelppMarginalVersesPoetryMarkers
        '
        Me.LinkLabelppMarginalVersesPoetryMarkers.AutoSize = True
        Me.LinkLabelppMarginalVersesPoetryMarkers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelppMarginalVersesPoetryMarkers.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LinkLabelppMarginalVersesPoetryMarkers.LinkColor = System.Drawing.SystemColors.HotTrack
        Me.LinkLabelppMarginalVersesPoetryMarkers.Location = New System.Drawing.Point(25, 199)
        Me.LinkLabelppMarginalVersesPoetryMarkers.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinkLabelppMarginalVersesPoetryMarkers.Name = "LinkLabelppMarginalVersesPoetryMarkers"
        Me.LinkLabelppMarginalVersesPoetryMarkers.Size = New System.Drawing.Size(166, 17)
        Me.LinkLabelppMarginalVersesPoetryMarkers.TabIndex = 1012
        Me.LinkLabelppMarginalVersesPoetryMarkers.TabStop = True
        Me.LinkLabelppMarginalVersesPoetryMarkers.Text = "Marker Options for Poetry"
        '
        'ppMarginalVersesToShow
        '
        Me.ppMarginalVersesToShow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ppMarginalVersesToShow.DropDownWidth = 300
    End Sub

End Class
End Namespace
