Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmDiglotWhiteSpaceReport
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtStats As System.Windows.Forms.TextBox
	Public WithEvents txtExtraFootNoteSpaceSecondary As System.Windows.Forms.Label
	Public WithEvents txtExtraFootNoteSpacePrimary As System.Windows.Forms.Label
	Public WithEvents txtExtraBodySpaceSecondary As System.Windows.Forms.Label
	Public WithEvents txtExtraBodySpacePrimary As System.Windows.Forms.Label
	Public WithEvents txtFootNoteSecondary As System.Windows.Forms.Label
	Public WithEvents txtFootNotePrimary As System.Windows.Forms.Label
	Public WithEvents txtBodySecondary As System.Windows.Forms.Label
	Public WithEvents txtBodyPrimary As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.txtStats = New System.Windows.Forms.TextBox()
            Me.Frame1 = New System.Windows.Forms.GroupBox()
            Me.txtExtraFootNoteSpaceSecondary = New System.Windows.Forms.Label()
            Me.txtExtraFootNoteSpacePrimary = New System.Windows.Forms.Label()
            Me.txtExtraBodySpaceSecondary = New System.Windows.Forms.Label()
            Me.txtExtraBodySpacePrimary = New System.Windows.Forms.Label()
            Me.txtFootNoteSecondary = New System.Windows.Forms.Label()
            Me.txtFootNotePrimary = New System.Windows.Forms.Label()
            Me.txtBodySecondary = New System.Windows.Forms.Label()
            Me.txtBodyPrimary = New System.Windows.Forms.Label()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.Label4 = New System.Windows.Forms.Label()
            Me.Frame1.SuspendLayout()
            Me.SuspendLayout()
            '
            'txtStats
            '
            Me.txtStats.AcceptsReturn = True
            Me.txtStats.BackColor = System.Drawing.SystemColors.Control
            Me.txtStats.Cursor = System.Windows.Forms.Cursors.IBeam
            Me.txtStats.Font = New System.Drawing.Font("Arial", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtStats.ForeColor = System.Drawing.SystemColors.WindowText
            Me.txtStats.Location = New System.Drawing.Point(10, 35)
            Me.txtStats.MaxLength = 0
            Me.txtStats.Multiline = True
            Me.txtStats.Name = "txtStats"
            Me.txtStats.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.txtStats.Size = New System.Drawing.Size(553, 587)
            Me.txtStats.TabIndex = 10
            '
            'Frame1
            '
            Me.Frame1.BackColor = System.Drawing.SystemColors.Window
            Me.Frame1.Controls.Add(Me.txtExtraFootNoteSpaceSecondary)
            Me.Frame1.Controls.Add(Me.txtExtraFootNoteSpacePrimary)
            Me.Frame1.Controls.Add(Me.txtExtraBodySpaceSecondary)
            Me.Frame1.Controls.Add(Me.txtExtraBodySpacePrimary)
            Me.Frame1.Controls.Add(Me.txtFootNoteSecondary)
            Me.Frame1.Controls.Add(Me.txtFootNotePrimary)
            Me.Frame1.Controls.Add(Me.txtBodySecondary)
            Me.Frame1.Controls.Add(Me.txtBodyPrimary)
            Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Frame1.Location = New System.Drawing.Point(571, 35)
            Me.Frame1.Name = "Frame1"
            Me.Frame1.Size = New System.Drawing.Size(494, 587)
            Me.Frame1.TabIndex = 0
            Me.Frame1.TabStop = False
            '
            'txtExtraFootNoteSpaceSecondary
            '
            Me.txtExtraFootNoteSpaceSecondary.BackColor = System.Drawing.Color.White
            Me.txtExtraFootNoteSpaceSecondary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtExtraFootNoteSpaceSecondary.Cursor = System.Windows.Forms.Cursors.Default
            Me.txtExtraFootNoteSpaceSecondary.Font = New System.Drawing.Font("Arial", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtExtraFootNoteSpaceSecondary.ForeColor = System.Drawing.SystemColors.WindowText
            Me.txtExtraFootNoteSpaceSecondary.Location = New System.Drawing.Point(256, 491)
            Me.txtExtraFootNoteSpaceSecondary.Name = "txtExtraFootNoteSpaceSecondary"
            Me.txtExtraFootNoteSpaceSecondary.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.txtExtraFootNoteSpaceSecondary.Size = New System.Drawing.Size(208, 70)
            Me.txtExtraFootNoteSpaceSecondary.TabIndex = 8
            Me.txtExtraFootNoteSpaceSecondary.Text = "White space left at the bottom of the secondary text column."
            '
            'txtExtraFootNoteSpacePrimary
            '
            Me.txtExtraFootNoteSpacePrimary.BackColor = System.Drawing.Color.White
            Me.txtExtraFootNoteSpacePrimary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtExtraFootNoteSpacePrimary.Cursor = System.Windows.Forms.Cursors.Default
            Me.txtExtraFootNoteSpacePrimary.Font = New System.Drawing.Font("Arial", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtExtraFootNoteSpacePrimary.ForeColor = System.Drawing.SystemColors.WindowText
            Me.txtExtraFootNoteSpacePrimary.Location = New System.Drawing.Point(30, 491)
            Me.txtExtraFootNoteSpacePrimary.Name = "txtExtraFootNoteSpacePrimary"
            Me.txtExtraFootNoteSpacePrimary.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.txtExtraFootNoteSpacePrimary.Size = New System.Drawing.Size(208, 70)
            Me.txtExtraFootNoteSpacePrimary.TabIndex = 7
            Me.txtExtraFootNoteSpacePrimary.Text = "White space left at the bottom of the primary text column"
            '
            'txtExtraBodySpaceSecondary
            '
            Me.txtExtraBodySpaceSecondary.BackColor = System.Drawing.Color.White
            Me.txtExtraBodySpaceSecondary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtExtraBodySpaceSecondary.Cursor = System.Windows.Forms.Cursors.Default
            Me.txtExtraBodySpaceSecondary.Font = New System.Drawing.Font("Arial", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtExtraBodySpaceSecondary.ForeColor = System.Drawing.SystemColors.WindowText
            Me.txtExtraBodySpaceSecondary.Location = New System.Drawing.Point(256, 423)
            Me.txtExtraBodySpaceSecondary.Name = "txtExtraBodySpaceSecondary"
            Me.txtExtraBodySpaceSecondary.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.txtExtraBodySpaceSecondary.Size = New System.Drawing.Size(208, 70)
            Me.txtExtraBodySpaceSecondary.TabIndex = 6
            Me.txtExtraBodySpaceSecondary.Text = "White space added into secondary text body to align chapters"
            '
            'txtExtraBodySpacePrimary
            '
            Me.txtExtraBodySpacePrimary.BackColor = System.Drawing.Color.White
            Me.txtExtraBodySpacePrimary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtExtraBodySpacePrimary.Cursor = System.Windows.Forms.Cursors.Default
            Me.txtExtraBodySpacePrimary.Font = New System.Drawing.Font("Arial", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtExtraBodySpacePrimary.ForeColor = System.Drawing.SystemColors.WindowText
            Me.txtExtraBodySpacePrimary.Location = New System.Drawing.Point(30, 423)
            Me.txtExtraBodySpacePrimary.Name = "txtExtraBodySpacePrimary"
            Me.txtExtraBodySpacePrimary.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.txtExtraBodySpacePrimary.Size = New System.Drawing.Size(208, 70)
            Me.txtExtraBodySpacePrimary.TabIndex = 5
            Me.txtExtraBodySpacePrimary.Text = "White space added into Primary text body to align chapters"
            '
            'txtFootNoteSecondary
            '
            Me.txtFootNoteSecondary.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
            Me.txtFootNoteSecondary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtFootNoteSecondary.Cursor = System.Windows.Forms.Cursors.Default
            Me.txtFootNoteSecondary.Font = New System.Drawing.Font("Arial", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtFootNoteSecondary.ForeColor = System.Drawing.SystemColors.WindowText
            Me.txtFootNoteSecondary.Location = New System.Drawing.Point(256, 336)
            Me.txtFootNoteSecondary.Name = "txtFootNoteSecondary"
            Me.txtFootNoteSecondary.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.txtFootNoteSecondary.Size = New System.Drawing.Size(208, 88)
            Me.txtFootNoteSecondary.TabIndex = 4
            Me.txtFootNoteSecondary.Text = "Secondary text footnotes"
            '
            'txtFootNotePrimary
            '
            Me.txtFootNotePrimary.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
            Me.txtFootNotePrimary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtFootNotePrimary.Cursor = System.Windows.Forms.Cursors.Default
            Me.txtFootNotePrimary.Font = New System.Drawing.Font("Arial", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtFootNotePrimary.ForeColor = System.Drawing.SystemColors.WindowText
            Me.txtFootNotePrimary.Location = New System.Drawing.Point(30, 336)
            Me.txtFootNotePrimary.Name = "txtFootNotePrimary"
            Me.txtFootNotePrimary.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.txtFootNotePrimary.Size = New System.Drawing.Size(208, 88)
            Me.txtFootNotePrimary.TabIndex = 3
            Me.txtFootNotePrimary.Text = "Primary text footnotes"
            '
            'txtBodySecondary
            '
            Me.txtBodySecondary.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
            Me.txtBodySecondary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtBodySecondary.Cursor = System.Windows.Forms.Cursors.Default
            Me.txtBodySecondary.Font = New System.Drawing.Font("Arial", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtBodySecondary.ForeColor = System.Drawing.SystemColors.WindowText
            Me.txtBodySecondary.Location = New System.Drawing.Point(256, 26)
            Me.txtBodySecondary.Name = "txtBodySecondary"
            Me.txtBodySecondary.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.txtBodySecondary.Size = New System.Drawing.Size(208, 312)
            Me.txtBodySecondary.TabIndex = 2
            Me.txtBodySecondary.Text = "Secondary text body"
            '
            'txtBodyPrimary
            '
            Me.txtBodyPrimary.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
            Me.txtBodyPrimary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.txtBodyPrimary.Cursor = System.Windows.Forms.Cursors.Default
            Me.txtBodyPrimary.Font = New System.Drawing.Font("Arial", 8.15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtBodyPrimary.ForeColor = System.Drawing.SystemColors.WindowText
            Me.txtBodyPrimary.Location = New System.Drawing.Point(30, 26)
            Me.txtBodyPrimary.Name = "txtBodyPrimary"
            Me.txtBodyPrimary.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.txtBodyPrimary.Size = New System.Drawing.Size(208, 312)
            Me.txtBodyPrimary.TabIndex = 1
            Me.txtBodyPrimary.Text = "Primary text body"
            '
            'Label1
            '
            Me.Label1.BackColor = System.Drawing.SystemColors.Control
            Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
            Me.Label1.Font = New System.Drawing.Font("Arial", 12.23!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label1.Location = New System.Drawing.Point(10, 9)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(553, 27)
            Me.Label1.TabIndex = 11
            Me.Label1.Text = "Statistics"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'Label4
            '
            Me.Label4.BackColor = System.Drawing.SystemColors.Control
            Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
            Me.Label4.Font = New System.Drawing.Font("Arial", 12.23!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label4.Location = New System.Drawing.Point(571, 9)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(494, 36)
            Me.Label4.TabIndex = 9
            Me.Label4.Text = "Average Page"
            Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
            '
            'FrmDiglotWhiteSpaceReport
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackColor = System.Drawing.SystemColors.Control
            Me.ClientSize = New System.Drawing.Size(1078, 632)
            Me.Controls.Add(Me.txtStats)
            Me.Controls.Add(Me.Frame1)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.Label4)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.KeyPreview = True
            Me.Location = New System.Drawing.Point(134, 164)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "FrmDiglotWhiteSpaceReport"
            Me.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Diglot White Space Report"
            Me.TopMost = True
            Me.Frame1.ResumeLayout(False)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
#End Region

    End Class
End Namespace
