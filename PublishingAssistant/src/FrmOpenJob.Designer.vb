Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmOpenJob
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.JobLabel = New System.Windows.Forms.Label()
    Me.ProjectLabel = New System.Windows.Forms.Label()
    Me.ProjectComboBox = New System.Windows.Forms.ComboBox()
    Me.JobComboBox = New System.Windows.Forms.ComboBox()
    Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
    Me.OpenButton = New System.Windows.Forms.Button()
    Me.CloseButton = New System.Windows.Forms.Button()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.FlowLayoutPanel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.ColumnCount = 2
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 36.36364!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 63.63636!))
    Me.TableLayoutPanel1.Controls.Add(Me.JobLabel, 0, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.ProjectLabel, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.ProjectComboBox, 1, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.JobComboBox, 1, 1)
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 2
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(242, 71)
    Me.TableLayoutPanel1.TabIndex = 0
    '
    'JobLabel
    '
    Me.JobLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.JobLabel.AutoSize = True
    Me.JobLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.JobLabel.Location = New System.Drawing.Point(61, 46)
    Me.JobLabel.Name = "JobLabel"
    Me.JobLabel.Size = New System.Drawing.Size(24, 13)
    Me.JobLabel.TabIndex = 1
    Me.JobLabel.Text = "Job"
    '
    'ProjectLabel
    '
    Me.ProjectLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.ProjectLabel.AutoSize = True
    Me.ProjectLabel.Location = New System.Drawing.Point(45, 11)
    Me.ProjectLabel.Name = "ProjectLabel"
    Me.ProjectLabel.Size = New System.Drawing.Size(40, 13)
    Me.ProjectLabel.TabIndex = 0
    Me.ProjectLabel.Text = "Project"
    '
    'ProjectComboBox
    '
    Me.ProjectComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.ProjectComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ProjectComboBox.FormattingEnabled = True
    Me.ProjectComboBox.Location = New System.Drawing.Point(91, 7)
    Me.ProjectComboBox.Name = "ProjectComboBox"
    Me.ProjectComboBox.Size = New System.Drawing.Size(148, 21)
    Me.ProjectComboBox.TabIndex = 2
    '
    'JobComboBox
    '
    Me.JobComboBox.Anchor = System.Windows.Forms.AnchorStyles.Left
    Me.JobComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.JobComboBox.FormattingEnabled = True
    Me.JobComboBox.Location = New System.Drawing.Point(91, 42)
    Me.JobComboBox.Name = "JobComboBox"
    Me.JobComboBox.Size = New System.Drawing.Size(148, 21)
    Me.JobComboBox.TabIndex = 3
    '
    'FlowLayoutPanel1
    '
    Me.FlowLayoutPanel1.Controls.Add(Me.OpenButton)
    Me.FlowLayoutPanel1.Controls.Add(Me.CloseButton)
    Me.FlowLayoutPanel1.Location = New System.Drawing.Point(88, 89)
    Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
    Me.FlowLayoutPanel1.Size = New System.Drawing.Size(166, 29)
    Me.FlowLayoutPanel1.TabIndex = 1
    '
    'OpenButton
    '
    Me.OpenButton.Enabled = False
    Me.OpenButton.Location = New System.Drawing.Point(3, 3)
    Me.OpenButton.Name = "OpenButton"
    Me.OpenButton.Size = New System.Drawing.Size(75, 23)
    Me.OpenButton.TabIndex = 0
    Me.OpenButton.Text = "Open"
    Me.OpenButton.UseVisualStyleBackColor = True
    '
    'CloseButton
    '
    Me.CloseButton.Location = New System.Drawing.Point(84, 3)
    Me.CloseButton.Name = "CloseButton"
    Me.CloseButton.Size = New System.Drawing.Size(75, 23)
    Me.CloseButton.TabIndex = 1
    Me.CloseButton.Text = "Cancel"
    Me.CloseButton.UseVisualStyleBackColor = True
    '
    'FrmOpenJob
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(266, 124)
    Me.Controls.Add(Me.FlowLayoutPanel1)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.Name = "FrmOpenJob"
    Me.Text = "Open Job"
    Me.TopMost = True
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel1.PerformLayout()
    Me.FlowLayoutPanel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents JobLabel As System.Windows.Forms.Label
    Friend WithEvents ProjectLabel As System.Windows.Forms.Label
    Friend WithEvents ProjectComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents JobComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents OpenButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
End Namespace
