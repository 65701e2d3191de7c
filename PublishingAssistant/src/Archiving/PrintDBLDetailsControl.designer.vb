Namespace PublishingAssistant.Archiving
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PrintDBLDetailsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.uiFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.uiEntryIDLabel = New System.Windows.Forms.Label()
        Me.uiEntryID = New System.Windows.Forms.TextBox()
        Me.uiEntryIDHelp = New System.Windows.Forms.Label()
        Me.uiNewEntry = New System.Windows.Forms.RadioButton()
        Me.label3 = New System.Windows.Forms.Label()
        Me.uiExistingEntry = New System.Windows.Forms.RadioButton()
        Me.label1 = New System.Windows.Forms.Label()
        Me.uiTextEntryID = New System.Windows.Forms.TextBox()
        Me.flowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.tableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.flowLayoutPanel1.SuspendLayout()
        Me.tableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'uiEntryIDLabel
        '
        Me.uiEntryIDLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.uiEntryIDLabel.AutoSize = True
        Me.uiEntryIDLabel.Location = New System.Drawing.Point(3, 54)
        Me.uiEntryIDLabel.Name = "uiEntryIDLabel"
        Me.uiEntryIDLabel.Size = New System.Drawing.Size(164, 13)
        Me.uiEntryIDLabel.TabIndex = 10
        Me.uiEntryIDLabel.Text = "DBL ID of Print-on-demand Entry:"
        Me.uiEntryIDLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.uiEntryIDLabel.Visible = False
        '
        'uiEntryID
        '
        Me.uiEntryID.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanel1.SetColumnSpan(Me.uiEntryID, 2)
        Me.uiEntryID.Location = New System.Drawing.Point(235, 51)
        Me.uiEntryID.Name = "uiEntryID"
        Me.uiEntryID.Size = New System.Drawing.Size(206, 20)
        Me.uiEntryID.TabIndex = 11
        Me.uiEntryID.Visible = False
        '
        'uiEntryIDHelp
        '
        Me.uiEntryIDHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.uiEntryIDHelp.AutoSize = True
        Me.tableLayoutPanel1.SetColumnSpan(Me.uiEntryIDHelp, 2)
        Me.uiEntryIDHelp.Location = New System.Drawing.Point(235, 74)
        Me.uiEntryIDHelp.Name = "uiEntryIDHelp"
        Me.uiEntryIDHelp.Size = New System.Drawing.Size(206, 13)
        Me.uiEntryIDHelp.TabIndex = 12
        Me.uiEntryIDHelp.Text = "e.g. 1234567890123456"
        Me.uiEntryIDHelp.Visible = False
        '
        'uiNewEntry
        '
        Me.uiNewEntry.AutoSize = True
        Me.uiNewEntry.Checked = True
        Me.uiNewEntry.Location = New System.Drawing.Point(3, 3)
        Me.uiNewEntry.Name = "uiNewEntry"
        Me.uiNewEntry.Size = New System.Drawing.Size(74, 17)
        Me.uiNewEntry.TabIndex = 0
        Me.uiNewEntry.TabStop = True
        Me.uiNewEntry.Text = "New Entry"
        Me.uiNewEntry.UseVisualStyleBackColor = True
        '
        'label3
        '
        Me.label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.label3.AutoSize = True
        Me.tableLayoutPanel1.SetColumnSpan(Me.label3, 2)
        Me.label3.Location = New System.Drawing.Point(235, 134)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(206, 39)
        Me.label3.TabIndex = 8
        Me.label3.Text = "e.g. 1234567890123456 or 1234567890123456:3 for a specific revision"
        '
        'uiExistingEntry
        '
        Me.uiExistingEntry.AutoSize = True
        Me.uiExistingEntry.Location = New System.Drawing.Point(83, 3)
        Me.uiExistingEntry.Name = "uiExistingEntry"
        Me.uiExistingEntry.Size = New System.Drawing.Size(138, 17)
        Me.uiExistingEntry.TabIndex = 1
        Me.uiExistingEntry.Text = "Update to Existing Entry"
        Me.uiExistingEntry.UseVisualStyleBackColor = True
        '
        'label1
        '
        Me.label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(3, 108)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(218, 26)
        Me.label1.TabIndex = 0
        Me.label1.Text = "DBL ID of Text Entry on which publication is based:"
        '
        'uiTextEntryID
        '
        Me.uiTextEntryID.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanel1.SetColumnSpan(Me.uiTextEntryID, 2)
        Me.uiTextEntryID.Location = New System.Drawing.Point(235, 111)
        Me.uiTextEntryID.Name = "uiTextEntryID"
        Me.uiTextEntryID.Size = New System.Drawing.Size(206, 20)
        Me.uiTextEntryID.TabIndex = 4
        '
        'flowLayoutPanel1
        '
        Me.flowLayoutPanel1.AutoSize = True
        Me.flowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tableLayoutPanel1.SetColumnSpan(Me.flowLayoutPanel1, 3)
        Me.flowLayoutPanel1.Controls.Add(Me.uiNewEntry)
        Me.flowLayoutPanel1.Controls.Add(Me.uiExistingEntry)
        Me.flowLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.flowLayoutPanel1.Name = "flowLayoutPanel1"
        Me.flowLayoutPanel1.Size = New System.Drawing.Size(360, 23)
        Me.flowLayoutPanel1.TabIndex = 9
        '
        'tableLayoutPanel1
        '
        Me.tableLayoutPanel1.ColumnCount = 3
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 52.39362!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 47.60638!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel1.Controls.Add(Me.label1, 0, 5)
        Me.tableLayoutPanel1.Controls.Add(Me.uiTextEntryID, 1, 5)
        Me.tableLayoutPanel1.Controls.Add(Me.label3, 1, 6)
        Me.tableLayoutPanel1.Controls.Add(Me.flowLayoutPanel1, 0, 0)
        Me.tableLayoutPanel1.Controls.Add(Me.uiEntryIDLabel, 0, 2)
        Me.tableLayoutPanel1.Controls.Add(Me.uiEntryID, 1, 2)
        Me.tableLayoutPanel1.Controls.Add(Me.uiEntryIDHelp, 1, 3)
        Me.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.tableLayoutPanel1.Name = "tableLayoutPanel1"
        Me.tableLayoutPanel1.RowCount = 12
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel1.Size = New System.Drawing.Size(444, 360)
        Me.tableLayoutPanel1.TabIndex = 6
        '
        'PrintDBLDetailsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tableLayoutPanel1)
        Me.Name = "PrintDBLDetailsControl"
        Me.Size = New System.Drawing.Size(444, 360)
        Me.flowLayoutPanel1.ResumeLayout(False)
        Me.flowLayoutPanel1.PerformLayout()
        Me.tableLayoutPanel1.ResumeLayout(False)
        Me.tableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents uiFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents uiEntryIDLabel As Label
    Private WithEvents uiEntryID As TextBox
    Private WithEvents tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents uiTextEntryID As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents flowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents uiNewEntry As System.Windows.Forms.RadioButton
    Private WithEvents uiExistingEntry As System.Windows.Forms.RadioButton
    Private WithEvents uiEntryIDHelp As System.Windows.Forms.Label
End Class
End Namespace
