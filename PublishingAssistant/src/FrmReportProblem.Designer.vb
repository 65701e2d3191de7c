Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmReportProblem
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmReportProblem))
        Me.labelEmail = New System.Windows.Forms.Label()
        Me.labelDocuments = New System.Windows.Forms.Label()
        Me.labelDescription = New System.Windows.Forms.Label()
        Me.tableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.helpBoxControl1 = New HelpSystem.HelpBoxControl()
        Me.cmdSend = New System.Windows.Forms.Button()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.tableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.ButtonDocuments = New System.Windows.Forms.Button()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.LabelDocumentsList = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ButtonFiles = New System.Windows.Forms.Button()
        Me.LabelFiles = New System.Windows.Forms.Label()
        Me.LabelFilesList = New System.Windows.Forms.Label()
        Me.tableLayoutPanel1.SuspendLayout()
        Me.panel1.SuspendLayout()
        Me.tableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'labelEmail
        '
        Me.labelEmail.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.labelEmail.AutoSize = True
        Me.labelEmail.Location = New System.Drawing.Point(2, 5)
        Me.labelEmail.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labelEmail.Name = "labelEmail"
        Me.labelEmail.Size = New System.Drawing.Size(101, 13)
        Me.labelEmail.TabIndex = 4
        Me.labelEmail.Text = "Your Email Address:"
        '
        'labelDocuments
        '
        Me.labelDocuments.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.labelDocuments.AutoSize = True
        Me.labelDocuments.Location = New System.Drawing.Point(2, 32)
        Me.labelDocuments.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labelDocuments.Name = "labelDocuments"
        Me.labelDocuments.Size = New System.Drawing.Size(127, 13)
        Me.labelDocuments.TabIndex = 1
        Me.labelDocuments.Text = "Documents with Problem:"
        '
        'labelDescription
        '
        Me.labelDescription.AutoSize = True
        Me.tableLayoutPanel2.SetColumnSpan(Me.labelDescription, 3)
        Me.labelDescription.Location = New System.Drawing.Point(2, 82)
        Me.labelDescription.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labelDescription.Name = "labelDescription"
        Me.labelDescription.Size = New System.Drawing.Size(237, 13)
        Me.labelDescription.TabIndex = 2
        Me.labelDescription.Text = "Description: (include steps to reproduce problem)"
        '
        'tableLayoutPanel1
        '
        Me.tableLayoutPanel1.ColumnCount = 3
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel1.Controls.Add(Me.cmdCancel, 2, 2)
        Me.tableLayoutPanel1.Controls.Add(Me.helpBoxControl1, 0, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.cmdSend, 1, 2)
        Me.tableLayoutPanel1.Controls.Add(Me.panel1, 0, 0)
        Me.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.tableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tableLayoutPanel1.Name = "tableLayoutPanel1"
        Me.tableLayoutPanel1.RowCount = 3
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel1.Size = New System.Drawing.Size(598, 409)
        Me.tableLayoutPanel1.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(505, 381)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(91, 26)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'helpBoxControl1
        '
        Me.helpBoxControl1.AllowResizeGuidedForm = False
        Me.helpBoxControl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tableLayoutPanel1.SetColumnSpan(Me.helpBoxControl1, 3)
        Me.helpBoxControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBoxControl1.HelpText = resources.GetString("helpBoxControl1.HelpText")
        Me.helpBoxControl1.Location = New System.Drawing.Point(2, 289)
        Me.helpBoxControl1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.helpBoxControl1.Name = "helpBoxControl1"
        Me.helpBoxControl1.Size = New System.Drawing.Size(594, 88)
        Me.helpBoxControl1.TabIndex = 23
        '
        'cmdSend
        '
        Me.cmdSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSend.AutoSize = True
        Me.cmdSend.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSend.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSend.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSend.Location = New System.Drawing.Point(410, 381)
        Me.cmdSend.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSend.Size = New System.Drawing.Size(91, 26)
        Me.cmdSend.TabIndex = 2
        Me.cmdSend.Text = "&Send"
        Me.cmdSend.UseVisualStyleBackColor = False
        '
        'panel1
        '
        Me.panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanel1.SetColumnSpan(Me.panel1, 3)
        Me.panel1.Controls.Add(Me.tableLayoutPanel2)
        Me.panel1.Location = New System.Drawing.Point(2, 2)
        Me.panel1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(594, 283)
        Me.panel1.TabIndex = 0
        '
        'tableLayoutPanel2
        '
        Me.tableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanel2.ColumnCount = 3
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutPanel2.Controls.Add(Me.labelEmail, 0, 0)
        Me.tableLayoutPanel2.Controls.Add(Me.labelDocuments, 0, 1)
        Me.tableLayoutPanel2.Controls.Add(Me.labelDescription, 0, 3)
        Me.tableLayoutPanel2.Controls.Add(Me.txtDescription, 0, 4)
        Me.tableLayoutPanel2.Controls.Add(Me.ButtonDocuments, 1, 1)
        Me.tableLayoutPanel2.Controls.Add(Me.txtEmail, 1, 0)
        Me.tableLayoutPanel2.Controls.Add(Me.LabelDocumentsList, 2, 1)
        Me.tableLayoutPanel2.Controls.Add(Me.ButtonFiles, 1, 2)
        Me.tableLayoutPanel2.Controls.Add(Me.LabelFiles, 0, 2)
        Me.tableLayoutPanel2.Controls.Add(Me.LabelFilesList, 2, 2)
        Me.tableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.tableLayoutPanel2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tableLayoutPanel2.Name = "tableLayoutPanel2"
        Me.tableLayoutPanel2.RowCount = 5
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel2.Size = New System.Drawing.Size(594, 283)
        Me.tableLayoutPanel2.TabIndex = 0
        '
        'txtDescription
        '
        Me.txtDescription.AcceptsReturn = True
        Me.txtDescription.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.tableLayoutPanel2.SetColumnSpan(Me.txtDescription, 3)
        Me.txtDescription.Location = New System.Drawing.Point(12, 97)
        Me.txtDescription.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(570, 184)
        Me.txtDescription.TabIndex = 2
        '
        'ButtonDocuments
        '
        Me.ButtonDocuments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonDocuments.Location = New System.Drawing.Point(134, 27)
        Me.ButtonDocuments.Name = "ButtonDocuments"
        Me.ButtonDocuments.Size = New System.Drawing.Size(135, 23)
        Me.ButtonDocuments.TabIndex = 5
        Me.ButtonDocuments.Text = "Add Documents"
        Me.ToolTip1.SetToolTip(Me.ButtonDocuments, "You must have a document selected in InDesign before you can add documents")
        Me.ButtonDocuments.UseVisualStyleBackColor = True
        '
        'txtEmail
        '
        Me.txtEmail.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanel2.SetColumnSpan(Me.txtEmail, 2)
        Me.txtEmail.Location = New System.Drawing.Point(133, 2)
        Me.txtEmail.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(459, 20)
        Me.txtEmail.TabIndex = 0
        '
        'LabelDocumentsList
        '
        Me.LabelDocumentsList.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelDocumentsList.Location = New System.Drawing.Point(275, 25)
        Me.LabelDocumentsList.Name = "LabelDocumentsList"
        Me.LabelDocumentsList.Size = New System.Drawing.Size(316, 26)
        Me.LabelDocumentsList.TabIndex = 6
        Me.LabelDocumentsList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'ButtonFiles
        '
        Me.ButtonFiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ButtonFiles.Location = New System.Drawing.Point(134, 56)
        Me.ButtonFiles.Name = "ButtonFiles"
        Me.ButtonFiles.Size = New System.Drawing.Size(135, 23)
        Me.ButtonFiles.TabIndex = 7
        Me.ButtonFiles.Text = "Add Files"
        Me.ButtonFiles.UseVisualStyleBackColor = True
        '
        'LabelFiles
        '
        Me.LabelFiles.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelFiles.AutoSize = True
        Me.LabelFiles.Location = New System.Drawing.Point(3, 61)
        Me.LabelFiles.Name = "LabelFiles"
        Me.LabelFiles.Size = New System.Drawing.Size(101, 13)
        Me.LabelFiles.TabIndex = 8
        Me.LabelFiles.Text = "Miscellaneous Files:"
        '
        'LabelFilesList
        '
        Me.LabelFilesList.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelFilesList.AutoSize = True
        Me.LabelFilesList.Location = New System.Drawing.Point(275, 61)
        Me.LabelFilesList.Name = "LabelFilesList"
        Me.LabelFilesList.Size = New System.Drawing.Size(316, 13)
        Me.LabelFilesList.TabIndex = 9
        '
        'FrmReportProblem
        '
        Me.AcceptButton = Me.cmdSend
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(598, 409)
        Me.Controls.Add(Me.tableLayoutPanel1)
        Me.Name = "FrmReportProblem"
        Me.Text = "Report Problem"
        Me.TopMost = True
        Me.tableLayoutPanel1.ResumeLayout(False)
        Me.tableLayoutPanel1.PerformLayout()
        Me.panel1.ResumeLayout(False)
        Me.tableLayoutPanel2.ResumeLayout(False)
        Me.tableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents labelEmail As System.Windows.Forms.Label
    Private WithEvents labelDocuments As System.Windows.Forms.Label
    Private WithEvents labelDescription As System.Windows.Forms.Label
    Private WithEvents tableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents txtDescription As System.Windows.Forms.TextBox
    Private WithEvents txtEmail As System.Windows.Forms.TextBox
    Private WithEvents tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents helpBoxControl1 As HelpSystem.HelpBoxControl
    Private WithEvents panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonDocuments As System.Windows.Forms.Button
    Friend WithEvents LabelDocumentsList As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents cmdSend As Button
    Friend WithEvents ButtonFiles As Button
    Friend WithEvents LabelFiles As Label
    Friend WithEvents LabelFilesList As Label
End Class
End Namespace
