Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmExceptionInformation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmExceptionInformation))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.importanceTextBox = New System.Windows.Forms.TextBox()
        Me.unusualTextBox = New System.Windows.Forms.TextBox()
        Me.lblTop = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.doingTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.screenCheckBox = New System.Windows.Forms.CheckBox()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.transmitCheckBox = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.importanceTextBox, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.unusualTextBox, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTop, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.doingTextBox, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.screenCheckBox, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.closeButton, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.transmitCheckBox, 0, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.TableLayoutPanel1.RowCount = 9
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(613, 489)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'importanceTextBox
        '
        Me.importanceTextBox.AcceptsReturn = True
        Me.importanceTextBox.AcceptsTab = True
        Me.importanceTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.importanceTextBox.Location = New System.Drawing.Point(309, 333)
        Me.importanceTextBox.Multiline = True
        Me.importanceTextBox.Name = "importanceTextBox"
        Me.importanceTextBox.Size = New System.Drawing.Size(291, 44)
        Me.importanceTextBox.TabIndex = 6
        '
        'unusualTextBox
        '
        Me.unusualTextBox.AcceptsReturn = True
        Me.unusualTextBox.AcceptsTab = True
        Me.unusualTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.unusualTextBox.Location = New System.Drawing.Point(309, 233)
        Me.unusualTextBox.Multiline = True
        Me.unusualTextBox.Name = "unusualTextBox"
        Me.unusualTextBox.Size = New System.Drawing.Size(291, 94)
        Me.unusualTextBox.TabIndex = 4
        '
        'lblTop
        '
        Me.lblTop.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblTop, 2)
        Me.lblTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTop.Location = New System.Drawing.Point(13, 0)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(587, 130)
        Me.lblTop.TabIndex = 0
        Me.lblTop.Text = resources.GetString("lblTop.Text")
        Me.lblTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(13, 130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(290, 100)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Briefly, what are you in the process of doing right now?"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'doingTextBox
        '
        Me.doingTextBox.AcceptsReturn = True
        Me.doingTextBox.AcceptsTab = True
        Me.doingTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.doingTextBox.Location = New System.Drawing.Point(309, 133)
        Me.doingTextBox.Multiline = True
        Me.doingTextBox.Name = "doingTextBox"
        Me.doingTextBox.Size = New System.Drawing.Size(291, 94)
        Me.doingTextBox.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(13, 230)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(290, 100)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Did you see or do anything unusual that might help us solve this problem (somethi" & _
    "ng in your data, InDesign, Windows, or your computer in general)?"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Location = New System.Drawing.Point(13, 330)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(290, 50)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "On a scale of 5, how important do you think it is for us to solve this particular " & _
    "problem?  (5 means ""very important"" and 1 means ""unimportant"".)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'screenCheckBox
        '
        Me.screenCheckBox.AutoSize = True
        Me.screenCheckBox.Checked = True
        Me.screenCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TableLayoutPanel1.SetColumnSpan(Me.screenCheckBox, 2)
        Me.screenCheckBox.Location = New System.Drawing.Point(13, 383)
        Me.screenCheckBox.Name = "screenCheckBox"
        Me.screenCheckBox.Size = New System.Drawing.Size(147, 17)
        Me.screenCheckBox.TabIndex = 9
        Me.screenCheckBox.Text = "Include a screen capture."
        Me.screenCheckBox.UseVisualStyleBackColor = True
        '
        'closeButton
        '
        Me.closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeButton.AutoSize = True
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.closeButton.Location = New System.Drawing.Point(525, 449)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(75, 23)
        Me.closeButton.TabIndex = 10
        Me.closeButton.Text = "Close"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 446)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(290, 29)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Thank you."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'transmitCheckBox
        '
        Me.transmitCheckBox.AutoSize = True
        Me.transmitCheckBox.Checked = True
        Me.transmitCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TableLayoutPanel1.SetColumnSpan(Me.transmitCheckBox, 2)
        Me.transmitCheckBox.Location = New System.Drawing.Point(13, 406)
        Me.transmitCheckBox.Name = "transmitCheckBox"
        Me.transmitCheckBox.Size = New System.Drawing.Size(478, 17)
        Me.transmitCheckBox.TabIndex = 12
        Me.transmitCheckBox.Text = "Transmit backup data ({0}). (This upload will be in the background and will not af" & _
    "fect your work.)"
        Me.transmitCheckBox.UseVisualStyleBackColor = True
        '
        'FrmExceptionInformation
        '
        Me.AcceptButton = Me.closeButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.closeButton
        Me.ClientSize = New System.Drawing.Size(613, 489)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "FrmExceptionInformation"
        Me.Text = "Exception Information"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents doingTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents unusualTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents importanceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents screenCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents transmitCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
