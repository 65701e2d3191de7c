Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmEditDocMetadata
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
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.propertyComboBox = New System.Windows.Forms.ComboBox()
        Me.propertyLabel = New System.Windows.Forms.Label()
        Me.selectDocumentsButton = New System.Windows.Forms.Button()
        Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.TopFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.BottomFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.saveButton = New System.Windows.Forms.Button()
        Me.previousButton = New System.Windows.Forms.Button()
        Me.originalButton = New System.Windows.Forms.Button()
        Me.MainTableLayoutPanel.SuspendLayout()
        Me.TopFlowLayoutPanel.SuspendLayout()
        Me.BottomFlowLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(322, 3)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "Close"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(403, 3)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'propertyComboBox
        '
        Me.propertyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.propertyComboBox.FormattingEnabled = True
        Me.propertyComboBox.Location = New System.Drawing.Point(558, 3)
        Me.propertyComboBox.Name = "propertyComboBox"
        Me.propertyComboBox.Size = New System.Drawing.Size(348, 21)
        Me.propertyComboBox.TabIndex = 4
        '
        'propertyLabel
        '
        Me.propertyLabel.AutoSize = True
        Me.propertyLabel.Location = New System.Drawing.Point(453, 7)
        Me.propertyLabel.Margin = New System.Windows.Forms.Padding(100, 7, 3, 0)
        Me.propertyLabel.Name = "propertyLabel"
        Me.propertyLabel.Size = New System.Drawing.Size(99, 13)
        Me.propertyLabel.TabIndex = 5
        Me.propertyLabel.Text = "Property for Editing:"
        '
        'selectDocumentsButton
        '
        Me.selectDocumentsButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.selectDocumentsButton.Location = New System.Drawing.Point(168, 3)
        Me.selectDocumentsButton.Name = "selectDocumentsButton"
        Me.selectDocumentsButton.Size = New System.Drawing.Size(182, 23)
        Me.selectDocumentsButton.TabIndex = 6
        Me.selectDocumentsButton.Text = "Select Documents for Editing"
        Me.selectDocumentsButton.UseVisualStyleBackColor = True
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.ColumnCount = 1
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.Controls.Add(Me.TopFlowLayoutPanel, 0, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.BottomFlowLayoutPanel, 0, 2)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.RowCount = 3
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainTableLayoutPanel.Size = New System.Drawing.Size(909, 476)
        Me.MainTableLayoutPanel.TabIndex = 7
        '
        'TopFlowLayoutPanel
        '
        Me.TopFlowLayoutPanel.AutoSize = True
        Me.TopFlowLayoutPanel.Controls.Add(Me.propertyComboBox)
        Me.TopFlowLayoutPanel.Controls.Add(Me.propertyLabel)
        Me.TopFlowLayoutPanel.Controls.Add(Me.selectDocumentsButton)
        Me.TopFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.TopFlowLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopFlowLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.TopFlowLayoutPanel.Name = "TopFlowLayoutPanel"
        Me.TopFlowLayoutPanel.Size = New System.Drawing.Size(909, 29)
        Me.TopFlowLayoutPanel.TabIndex = 0
        '
        'BottomFlowLayoutPanel
        '
        Me.BottomFlowLayoutPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BottomFlowLayoutPanel.AutoSize = True
        Me.BottomFlowLayoutPanel.Controls.Add(Me.ButtonCancel)
        Me.BottomFlowLayoutPanel.Controls.Add(Me.ButtonOK)
        Me.BottomFlowLayoutPanel.Controls.Add(Me.saveButton)
        Me.BottomFlowLayoutPanel.Controls.Add(Me.previousButton)
        Me.BottomFlowLayoutPanel.Controls.Add(Me.originalButton)
        Me.BottomFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BottomFlowLayoutPanel.Location = New System.Drawing.Point(428, 447)
        Me.BottomFlowLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.BottomFlowLayoutPanel.Name = "BottomFlowLayoutPanel"
        Me.BottomFlowLayoutPanel.Size = New System.Drawing.Size(481, 29)
        Me.BottomFlowLayoutPanel.TabIndex = 7
        Me.BottomFlowLayoutPanel.WrapContents = False
        '
        'saveButton
        '
        Me.saveButton.Location = New System.Drawing.Point(241, 3)
        Me.saveButton.Name = "saveButton"
        Me.saveButton.Size = New System.Drawing.Size(75, 23)
        Me.saveButton.TabIndex = 5
        Me.saveButton.Text = "Save"
        Me.saveButton.UseVisualStyleBackColor = True
        '
        'previousButton
        '
        Me.previousButton.Location = New System.Drawing.Point(119, 3)
        Me.previousButton.Name = "previousButton"
        Me.previousButton.Size = New System.Drawing.Size(116, 23)
        Me.previousButton.TabIndex = 3
        Me.previousButton.Text = "Keep Current Values"
        Me.previousButton.UseVisualStyleBackColor = True
        '
        'originalButton
        '
        Me.originalButton.Location = New System.Drawing.Point(3, 3)
        Me.originalButton.Name = "originalButton"
        Me.originalButton.Size = New System.Drawing.Size(110, 23)
        Me.originalButton.TabIndex = 4
        Me.originalButton.Text = "Use Original Values"
        Me.originalButton.UseVisualStyleBackColor = True
        '
        'FrmEditDocMetadata
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(909, 476)
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.Name = "FrmEditDocMetadata"
        Me.Text = "Edit Metadata in InDesign Documents"
        Me.TopMost = True
        Me.MainTableLayoutPanel.ResumeLayout(False)
        Me.MainTableLayoutPanel.PerformLayout()
        Me.TopFlowLayoutPanel.ResumeLayout(False)
        Me.TopFlowLayoutPanel.PerformLayout()
        Me.BottomFlowLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents propertyComboBox As ComboBox
    Friend WithEvents propertyLabel As Label
    Friend WithEvents selectDocumentsButton As Button
    Friend WithEvents MainTableLayoutPanel As TableLayoutPanel
    Friend WithEvents TopFlowLayoutPanel As FlowLayoutPanel
    Friend WithEvents BottomFlowLayoutPanel As FlowLayoutPanel
    Friend WithEvents previousButton As Button
    Friend WithEvents originalButton As Button
    Friend WithEvents saveButton As Button
End Class
End Namespace
