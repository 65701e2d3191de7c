Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNewJob
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmNewJob))
    Me.Label1 = New System.Windows.Forms.Label()
    Me.JobName = New System.Windows.Forms.TextBox()
    Me.UseExistingSettings = New System.Windows.Forms.CheckBox()
    Me.IsPOD = New System.Windows.Forms.CheckBox()
    Me.tableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.cmdCancel = New System.Windows.Forms.Button()
    Me.cmdOK = New System.Windows.Forms.Button()
    Me.tableLayoutPanel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(29, 46)
    Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(234, 17)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "New Job Name (Book Group Name)"
    '
    'JobName
    '
    Me.JobName.Location = New System.Drawing.Point(336, 42)
    Me.JobName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.JobName.Name = "JobName"
    Me.JobName.Size = New System.Drawing.Size(248, 22)
    Me.JobName.TabIndex = 1
    '
    'UseExistingSettings
    '
    Me.UseExistingSettings.AutoSize = True
    Me.UseExistingSettings.Location = New System.Drawing.Point(33, 90)
    Me.UseExistingSettings.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.UseExistingSettings.Name = "UseExistingSettings"
    Me.UseExistingSettings.Size = New System.Drawing.Size(167, 21)
    Me.UseExistingSettings.TabIndex = 2
    Me.UseExistingSettings.Text = "Use existing settings?"
    Me.UseExistingSettings.UseVisualStyleBackColor = True
    '
    'IsPOD
    '
    Me.IsPOD.AutoSize = True
    Me.IsPOD.Location = New System.Drawing.Point(33, 132)
    Me.IsPOD.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.IsPOD.Name = "IsPOD"
    Me.IsPOD.Size = New System.Drawing.Size(183, 21)
    Me.IsPOD.TabIndex = 3
    Me.IsPOD.Text = "Is Print-on-Demand job?"
    Me.IsPOD.UseVisualStyleBackColor = True
    '
    'tableLayoutPanel1
    '
    Me.tableLayoutPanel1.ColumnCount = 3
    Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tableLayoutPanel1.Controls.Add(Me.cmdCancel, 2, 0)
    Me.tableLayoutPanel1.Controls.Add(Me.cmdOK, 1, 0)
    Me.tableLayoutPanel1.Location = New System.Drawing.Point(33, 180)
    Me.tableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.tableLayoutPanel1.Name = "tableLayoutPanel1"
    Me.tableLayoutPanel1.RowCount = 1
    Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.tableLayoutPanel1.Size = New System.Drawing.Size(554, 35)
    Me.tableLayoutPanel1.TabIndex = 45
    '
    'cmdCancel
    '
    Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
    Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdCancel.Location = New System.Drawing.Point(427, 2)
    Me.cmdCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdCancel.Size = New System.Drawing.Size(124, 30)
    Me.cmdCancel.TabIndex = 28
    Me.cmdCancel.Text = "&Cancel"
    Me.cmdCancel.UseVisualStyleBackColor = False
    '
    'cmdOK
    '
    Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
    Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdOK.Location = New System.Drawing.Point(300, 2)
    Me.cmdOK.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdOK.Size = New System.Drawing.Size(121, 30)
    Me.cmdOK.TabIndex = 27
    Me.cmdOK.Text = "&OK"
    Me.cmdOK.UseVisualStyleBackColor = False
    '
    'FrmNewJob
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(619, 236)
    Me.Controls.Add(Me.tableLayoutPanel1)
    Me.Controls.Add(Me.IsPOD)
    Me.Controls.Add(Me.UseExistingSettings)
    Me.Controls.Add(Me.JobName)
    Me.Controls.Add(Me.Label1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FrmNewJob"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "New Job Settings"
    Me.TopMost = True
    Me.tableLayoutPanel1.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents JobName As System.Windows.Forms.TextBox
  Friend WithEvents UseExistingSettings As System.Windows.Forms.CheckBox
  Friend WithEvents IsPOD As System.Windows.Forms.CheckBox
  Private WithEvents tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Public WithEvents cmdCancel As System.Windows.Forms.Button
  Public WithEvents cmdOK As System.Windows.Forms.Button

End Class
End Namespace
