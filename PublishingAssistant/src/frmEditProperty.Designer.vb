Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEditProperty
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
        Me.TextBoxPropertyValueText = New System.Windows.Forms.TextBox()
        Me.TextBoxPropertyName = New System.Windows.Forms.TextBox()
        Me.LabelPropertyName = New System.Windows.Forms.Label()
        Me.LabelPropertyValue = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ComboBoxPropertyValue = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'TextBoxPropertyValueText
        '
        Me.TextBoxPropertyValueText.Location = New System.Drawing.Point(171, 42)
        Me.TextBoxPropertyValueText.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxPropertyValueText.Name = "TextBoxPropertyValueText"
        Me.TextBoxPropertyValueText.Size = New System.Drawing.Size(332, 22)
        Me.TextBoxPropertyValueText.TabIndex = 1
        '
        'TextBoxPropertyName
        '
        Me.TextBoxPropertyName.Location = New System.Drawing.Point(171, 10)
        Me.TextBoxPropertyName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxPropertyName.Name = "TextBoxPropertyName"
        Me.TextBoxPropertyName.ReadOnly = True
        Me.TextBoxPropertyName.Size = New System.Drawing.Size(332, 22)
        Me.TextBoxPropertyName.TabIndex = 2
        '
        'LabelPropertyName
        '
        Me.LabelPropertyName.Location = New System.Drawing.Point(16, 14)
        Me.LabelPropertyName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelPropertyName.Name = "LabelPropertyName"
        Me.LabelPropertyName.Size = New System.Drawing.Size(147, 21)
        Me.LabelPropertyName.TabIndex = 3
        Me.LabelPropertyName.Text = "Property Name"
        '
        'LabelPropertyValue
        '
        Me.LabelPropertyValue.Location = New System.Drawing.Point(16, 46)
        Me.LabelPropertyValue.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelPropertyValue.Name = "LabelPropertyValue"
        Me.LabelPropertyValue.Size = New System.Drawing.Size(147, 21)
        Me.LabelPropertyValue.TabIndex = 4
        Me.LabelPropertyValue.Text = "Property Value"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(399, 74)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(107, 28)
        Me.ButtonCancel.TabIndex = 7
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(279, 74)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(107, 28)
        Me.ButtonOK.TabIndex = 6
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ComboBoxPropertyValue
        '
        Me.ComboBoxPropertyValue.FormattingEnabled = True
        Me.ComboBoxPropertyValue.Location = New System.Drawing.Point(171, 41)
        Me.ComboBoxPropertyValue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboBoxPropertyValue.Name = "ComboBoxPropertyValue"
        Me.ComboBoxPropertyValue.Size = New System.Drawing.Size(332, 24)
        Me.ComboBoxPropertyValue.TabIndex = 8
        '
        'frmEditProperty
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(520, 107)
        Me.Controls.Add(Me.ComboBoxPropertyValue)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.LabelPropertyValue)
        Me.Controls.Add(Me.LabelPropertyName)
        Me.Controls.Add(Me.TextBoxPropertyName)
        Me.Controls.Add(Me.TextBoxPropertyValueText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxPropertyValueText As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPropertyName As System.Windows.Forms.TextBox
    Friend WithEvents LabelPropertyName As System.Windows.Forms.Label
    Friend WithEvents LabelPropertyValue As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ComboBoxPropertyValue As System.Windows.Forms.ComboBox

End Class
End Namespace
