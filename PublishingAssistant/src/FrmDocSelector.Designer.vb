Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDocSelector
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Public WithEvents lstDocs As System.Windows.Forms.ListBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lstDocs = New System.Windows.Forms.ListBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.RadioButton1FigsSelected = New System.Windows.Forms.RadioButton()
        Me.RadioButtonFigsAll = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'lstDocs
        '
        Me.lstDocs.BackColor = System.Drawing.SystemColors.Window
        Me.lstDocs.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstDocs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDocs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDocs.ItemHeight = 16
        Me.lstDocs.Location = New System.Drawing.Point(9, 8)
        Me.lstDocs.Name = "lstDocs"
        Me.lstDocs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstDocs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDocs.Size = New System.Drawing.Size(661, 228)
        Me.lstDocs.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(573, 264)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(96, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(573, 295)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(96, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'RadioButton1FigsSelected
        '
        Me.RadioButton1FigsSelected.AutoSize = True
        Me.RadioButton1FigsSelected.Location = New System.Drawing.Point(14, 266)
        Me.RadioButton1FigsSelected.Name = "RadioButton1FigsSelected"
        Me.RadioButton1FigsSelected.Size = New System.Drawing.Size(412, 21)
        Me.RadioButton1FigsSelected.TabIndex = 5
        Me.RadioButton1FigsSelected.TabStop = True
        Me.RadioButton1FigsSelected.Text = "Backup only the pictures currently in the selected documents"
        Me.RadioButton1FigsSelected.UseVisualStyleBackColor = True
        '
        'RadioButtonFigsAll
        '
        Me.RadioButtonFigsAll.AutoSize = True
        Me.RadioButtonFigsAll.Location = New System.Drawing.Point(14, 292)
        Me.RadioButtonFigsAll.Name = "RadioButtonFigsAll"
        Me.RadioButtonFigsAll.Size = New System.Drawing.Size(278, 21)
        Me.RadioButtonFigsAll.TabIndex = 6
        Me.RadioButtonFigsAll.TabStop = True
        Me.RadioButtonFigsAll.Text = "Backup all pictures in the Figures folder"
        Me.RadioButtonFigsAll.UseVisualStyleBackColor = True
        '
        'frmDocSelector
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(681, 329)
        Me.Controls.Add(Me.RadioButtonFigsAll)
        Me.Controls.Add(Me.RadioButton1FigsSelected)
        Me.Controls.Add(Me.lstDocs)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(794, 266)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDocSelector"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select documents to backup"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioButton1FigsSelected As RadioButton
    Friend WithEvents RadioButtonFigsAll As RadioButton
End Class
End Namespace
