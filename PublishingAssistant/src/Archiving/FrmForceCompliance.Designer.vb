Namespace PublishingAssistant.Archiving
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmForceCompliance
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
        Me.CompliantSizeComboBox = New System.Windows.Forms.ComboBox()
        Me.CompliantSizeLabel = New System.Windows.Forms.Label()
        Me.EdgeSpaceGroup = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.RecalcInOutsideButton = New System.Windows.Forms.Button()
        Me.TopLabel = New System.Windows.Forms.Label()
        Me.BottomLabel = New System.Windows.Forms.Label()
        Me.OutsideTargetEdgeTextBox = New System.Windows.Forms.TextBox()
        Me.OutsideLabel = New System.Windows.Forms.Label()
        Me.InsideTargetEdgeTextBox = New System.Windows.Forms.TextBox()
        Me.InsideLabel = New System.Windows.Forms.Label()
        Me.TopTargetEdgeTextBox = New System.Windows.Forms.TextBox()
        Me.BottomTargetEdgeTextBox = New System.Windows.Forms.TextBox()
        Me.RecalcTopBottomButton = New System.Windows.Forms.Button()
        Me.ComplianceTable = New System.Windows.Forms.TableLayoutPanel()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ErrorTextLabel = New System.Windows.Forms.Label()
        Me.SubmitButton = New System.Windows.Forms.Button()
        Me.EdgeSpaceGroup.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.ComplianceTable.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CompliantSizeComboBox
        '
        Me.CompliantSizeComboBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CompliantSizeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CompliantSizeComboBox.FormattingEnabled = True
        Me.CompliantSizeComboBox.Location = New System.Drawing.Point(17, 53)
        Me.CompliantSizeComboBox.Name = "CompliantSizeComboBox"
        Me.CompliantSizeComboBox.Size = New System.Drawing.Size(121, 21)
        Me.CompliantSizeComboBox.TabIndex = 0
        '
        'CompliantSizeLabel
        '
        Me.CompliantSizeLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CompliantSizeLabel.AutoSize = True
        Me.CompliantSizeLabel.Location = New System.Drawing.Point(22, 37)
        Me.CompliantSizeLabel.Name = "CompliantSizeLabel"
        Me.CompliantSizeLabel.Size = New System.Drawing.Size(112, 13)
        Me.CompliantSizeLabel.TabIndex = 1
        Me.CompliantSizeLabel.Text = "Select Compliant Size:"
        '
        'EdgeSpaceGroup
        '
        Me.EdgeSpaceGroup.AutoSize = True
        Me.EdgeSpaceGroup.Controls.Add(Me.TableLayoutPanel2)
        Me.EdgeSpaceGroup.Location = New System.Drawing.Point(159, 3)
        Me.EdgeSpaceGroup.Name = "EdgeSpaceGroup"
        Me.ComplianceTable.SetRowSpan(Me.EdgeSpaceGroup, 2)
        Me.EdgeSpaceGroup.Size = New System.Drawing.Size(399, 94)
        Me.EdgeSpaceGroup.TabIndex = 2
        Me.EdgeSpaceGroup.TabStop = False
        Me.EdgeSpaceGroup.Text = "Desired EdgeSpace"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 5
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.RecalcInOutsideButton, 4, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.TopLabel, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.BottomLabel, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.OutsideTargetEdgeTextBox, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.OutsideLabel, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.InsideTargetEdgeTextBox, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.InsideLabel, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TopTargetEdgeTextBox, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.BottomTargetEdgeTextBox, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.RecalcTopBottomButton, 4, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(6, 19)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(388, 63)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'RecalcInOutsideButton
        '
        Me.RecalcInOutsideButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.RecalcInOutsideButton.Location = New System.Drawing.Point(254, 35)
        Me.RecalcInOutsideButton.Name = "RecalcInOutsideButton"
        Me.RecalcInOutsideButton.Size = New System.Drawing.Size(130, 23)
        Me.RecalcInOutsideButton.TabIndex = 9
        Me.RecalcInOutsideButton.Text = "Recalculate Outside"
        Me.RecalcInOutsideButton.UseVisualStyleBackColor = True
        '
        'TopLabel
        '
        Me.TopLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TopLabel.AutoSize = True
        Me.TopLabel.Location = New System.Drawing.Point(13, 40)
        Me.TopLabel.Name = "TopLabel"
        Me.TopLabel.Size = New System.Drawing.Size(54, 13)
        Me.TopLabel.TabIndex = 0
        Me.TopLabel.Text = "Top (mm):"
        '
        'BottomLabel
        '
        Me.BottomLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.BottomLabel.AutoSize = True
        Me.BottomLabel.Location = New System.Drawing.Point(129, 40)
        Me.BottomLabel.Name = "BottomLabel"
        Me.BottomLabel.Size = New System.Drawing.Size(68, 13)
        Me.BottomLabel.TabIndex = 2
        Me.BottomLabel.Text = "Bottom (mm):"
        '
        'OutsideTargetEdgeTextBox
        '
        Me.OutsideTargetEdgeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.OutsideTargetEdgeTextBox.Location = New System.Drawing.Point(203, 5)
        Me.OutsideTargetEdgeTextBox.Name = "OutsideTargetEdgeTextBox"
        Me.OutsideTargetEdgeTextBox.Size = New System.Drawing.Size(44, 20)
        Me.OutsideTargetEdgeTextBox.TabIndex = 5
        '
        'OutsideLabel
        '
        Me.OutsideLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.OutsideLabel.AutoSize = True
        Me.OutsideLabel.Location = New System.Drawing.Point(126, 9)
        Me.OutsideLabel.Name = "OutsideLabel"
        Me.OutsideLabel.Size = New System.Drawing.Size(71, 13)
        Me.OutsideLabel.TabIndex = 4
        Me.OutsideLabel.Text = "Outside (mm):"
        '
        'InsideTargetEdgeTextBox
        '
        Me.InsideTargetEdgeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.InsideTargetEdgeTextBox.Location = New System.Drawing.Point(73, 5)
        Me.InsideTargetEdgeTextBox.Name = "InsideTargetEdgeTextBox"
        Me.InsideTargetEdgeTextBox.Size = New System.Drawing.Size(44, 20)
        Me.InsideTargetEdgeTextBox.TabIndex = 3
        '
        'InsideLabel
        '
        Me.InsideLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.InsideLabel.AutoSize = True
        Me.InsideLabel.Location = New System.Drawing.Point(4, 9)
        Me.InsideLabel.Name = "InsideLabel"
        Me.InsideLabel.Size = New System.Drawing.Size(63, 13)
        Me.InsideLabel.TabIndex = 2
        Me.InsideLabel.Text = "Inside (mm):"
        '
        'TopTargetEdgeTextBox
        '
        Me.TopTargetEdgeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TopTargetEdgeTextBox.Location = New System.Drawing.Point(73, 37)
        Me.TopTargetEdgeTextBox.Name = "TopTargetEdgeTextBox"
        Me.TopTargetEdgeTextBox.Size = New System.Drawing.Size(44, 20)
        Me.TopTargetEdgeTextBox.TabIndex = 7
        '
        'BottomTargetEdgeTextBox
        '
        Me.BottomTargetEdgeTextBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BottomTargetEdgeTextBox.Location = New System.Drawing.Point(203, 37)
        Me.BottomTargetEdgeTextBox.Name = "BottomTargetEdgeTextBox"
        Me.BottomTargetEdgeTextBox.Size = New System.Drawing.Size(44, 20)
        Me.BottomTargetEdgeTextBox.TabIndex = 8
        '
        'RecalcTopBottomButton
        '
        Me.RecalcTopBottomButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.RecalcTopBottomButton.Location = New System.Drawing.Point(254, 4)
        Me.RecalcTopBottomButton.Name = "RecalcTopBottomButton"
        Me.RecalcTopBottomButton.Size = New System.Drawing.Size(130, 23)
        Me.RecalcTopBottomButton.TabIndex = 6
        Me.RecalcTopBottomButton.Text = "Recalculate Bottom"
        Me.RecalcTopBottomButton.UseVisualStyleBackColor = True
        '
        'ComplianceTable
        '
        Me.ComplianceTable.ColumnCount = 3
        Me.ComplianceTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156.0!))
        Me.ComplianceTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 405.0!))
        Me.ComplianceTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156.0!))
        Me.ComplianceTable.Controls.Add(Me.CompliantSizeLabel, 0, 0)
        Me.ComplianceTable.Controls.Add(Me.EdgeSpaceGroup, 1, 0)
        Me.ComplianceTable.Controls.Add(Me.CompliantSizeComboBox, 0, 1)
        Me.ComplianceTable.Controls.Add(Me.CloseButton, 2, 1)
        Me.ComplianceTable.Controls.Add(Me.FlowLayoutPanel1, 2, 0)
        Me.ComplianceTable.Location = New System.Drawing.Point(12, 12)
        Me.ComplianceTable.Name = "ComplianceTable"
        Me.ComplianceTable.RowCount = 2
        Me.ComplianceTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ComplianceTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ComplianceTable.Size = New System.Drawing.Size(707, 100)
        Me.ComplianceTable.TabIndex = 3
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(564, 53)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(140, 23)
        Me.CloseButton.TabIndex = 4
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.ErrorTextLabel)
        Me.FlowLayoutPanel1.Controls.Add(Me.SubmitButton)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(561, 0)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(148, 50)
        Me.FlowLayoutPanel1.TabIndex = 5
        '
        'ErrorTextLabel
        '
        Me.ErrorTextLabel.AutoSize = True
        Me.ErrorTextLabel.Location = New System.Drawing.Point(3, 3)
        Me.ErrorTextLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.ErrorTextLabel.Name = "ErrorTextLabel"
        Me.ErrorTextLabel.Size = New System.Drawing.Size(50, 13)
        Me.ErrorTextLabel.TabIndex = 4
        Me.ErrorTextLabel.Text = "ErrorText"
        '
        'SubmitButton
        '
        Me.SubmitButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.SubmitButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.SubmitButton.Enabled = False
        Me.SubmitButton.Location = New System.Drawing.Point(3, 19)
        Me.SubmitButton.Name = "SubmitButton"
        Me.SubmitButton.Size = New System.Drawing.Size(140, 23)
        Me.SubmitButton.TabIndex = 3
        Me.SubmitButton.Text = "Create Compliant PDF"
        Me.SubmitButton.UseVisualStyleBackColor = True
        '
        'FrmForceCompliance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(725, 123)
        Me.Controls.Add(Me.ComplianceTable)
        Me.Name = "FrmForceCompliance"
        Me.Text = "Create Compliant Submission"
        Me.EdgeSpaceGroup.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ComplianceTable.ResumeLayout(False)
        Me.ComplianceTable.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CompliantSizeComboBox As ComboBox
    Friend WithEvents CompliantSizeLabel As Label
    Friend WithEvents EdgeSpaceGroup As GroupBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents RecalcInOutsideButton As Button
    Friend WithEvents TopLabel As Label
    Friend WithEvents BottomLabel As Label
    Friend WithEvents RecalcTopBottomButton As Button
    Friend WithEvents OutsideTargetEdgeTextBox As TextBox
    Friend WithEvents OutsideLabel As Label
    Friend WithEvents InsideTargetEdgeTextBox As TextBox
    Friend WithEvents InsideLabel As Label
    Friend WithEvents TopTargetEdgeTextBox As TextBox
    Friend WithEvents BottomTargetEdgeTextBox As TextBox
    Friend WithEvents ComplianceTable As TableLayoutPanel
    Friend WithEvents CloseButton As Button
    Friend WithEvents SubmitButton As Button
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents ErrorTextLabel As Label
End Class
End Namespace
