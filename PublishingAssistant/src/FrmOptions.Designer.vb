Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOptions
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents chkAutoAdjustImages As System.Windows.Forms.CheckBox
    Public WithEvents chkPreferShrinkFirst As System.Windows.Forms.CheckBox
    Public WithEvents chkAutoColBalance As System.Windows.Forms.CheckBox
    Public WithEvents chkValidateHeadersWhenValidatingPage As System.Windows.Forms.CheckBox
    Public WithEvents chkValidateAfterShrinkExpand As System.Windows.Forms.CheckBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmdClose As System.Windows.Forms.Button
    '**************************************************************
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    '**************************************************************
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.chkUpdateHeaderWhenValidating = New System.Windows.Forms.CheckBox()
        Me.chkAutoAdjustImages = New System.Windows.Forms.CheckBox()
        Me.chkAttemptOpenCorrectIDVersion = New System.Windows.Forms.CheckBox()
        Me.chkPreferShrinkFirst = New System.Windows.Forms.CheckBox()
        Me.chkAutoColBalance = New System.Windows.Forms.CheckBox()
        Me.chkValidateHeadersWhenValidatingPage = New System.Windows.Forms.CheckBox()
        Me.chkValidateAfterShrinkExpand = New System.Windows.Forms.CheckBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.tableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.flowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.label4 = New System.Windows.Forms.Label()
        Me.uiProxyUsername = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.uiProxyPassword = New System.Windows.Forms.TextBox()
        Me.flowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.label2 = New System.Windows.Forms.Label()
        Me.uiProxyHost = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.uiProxyPort = New System.Windows.Forms.TextBox()
        Me.GroupBoxOptionFiguresFolder = New System.Windows.Forms.GroupBox()
        Me.ButtonBrowse = New System.Windows.Forms.Button()
        Me.TextBoxOptionalFigFolder = New System.Windows.Forms.TextBox()
        Me.CheckBoxOptionFiguresFolder = New System.Windows.Forms.CheckBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkUpdateGutterRuleWhenValidating = New System.Windows.Forms.CheckBox()
        Me.Frame1.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.tableLayoutPanel3.SuspendLayout()
        Me.flowLayoutPanel2.SuspendLayout()
        Me.flowLayoutPanel1.SuspendLayout()
        Me.GroupBoxOptionFiguresFolder.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.chkUpdateGutterRuleWhenValidating)
        Me.Frame1.Controls.Add(Me.chkUpdateHeaderWhenValidating)
        Me.Frame1.Controls.Add(Me.chkAutoAdjustImages)
        Me.Frame1.Controls.Add(Me.chkAttemptOpenCorrectIDVersion)
        Me.Frame1.Controls.Add(Me.chkPreferShrinkFirst)
        Me.Frame1.Controls.Add(Me.chkAutoColBalance)
        Me.Frame1.Controls.Add(Me.chkValidateHeadersWhenValidatingPage)
        Me.Frame1.Controls.Add(Me.chkValidateAfterShrinkExpand)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(6, 3)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(498, 218)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        '
        'chkUpdateHeaderWhenValidating
        '
        Me.chkUpdateHeaderWhenValidating.BackColor = System.Drawing.SystemColors.Control
        Me.chkUpdateHeaderWhenValidating.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUpdateHeaderWhenValidating.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUpdateHeaderWhenValidating.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUpdateHeaderWhenValidating.Location = New System.Drawing.Point(269, 68)
        Me.chkUpdateHeaderWhenValidating.Name = "chkUpdateHeaderWhenValidating"
        Me.chkUpdateHeaderWhenValidating.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUpdateHeaderWhenValidating.Size = New System.Drawing.Size(229, 36)
        Me.chkUpdateHeaderWhenValidating.TabIndex = 6
        Me.chkUpdateHeaderWhenValidating.Text = "Update header when validating a single page"
        Me.chkUpdateHeaderWhenValidating.UseVisualStyleBackColor = False
        '
        'chkAutoAdjustImages
        '
        Me.chkAutoAdjustImages.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoAdjustImages.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutoAdjustImages.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoAdjustImages.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoAdjustImages.Location = New System.Drawing.Point(269, 19)
        Me.chkAutoAdjustImages.Name = "chkAutoAdjustImages"
        Me.chkAutoAdjustImages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutoAdjustImages.Size = New System.Drawing.Size(229, 36)
        Me.chkAutoAdjustImages.TabIndex = 5
        Me.chkAutoAdjustImages.Text = "Automatically make images snap to the baseline grid when validating pages"
        Me.chkAutoAdjustImages.UseVisualStyleBackColor = False
        '
        'chkAttemptOpenCorrectIDVersion
        '
        Me.chkAttemptOpenCorrectIDVersion.BackColor = System.Drawing.SystemColors.Control
        Me.chkAttemptOpenCorrectIDVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAttemptOpenCorrectIDVersion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAttemptOpenCorrectIDVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAttemptOpenCorrectIDVersion.Location = New System.Drawing.Point(269, 159)
        Me.chkAttemptOpenCorrectIDVersion.Name = "chkAttemptOpenCorrectIDVersion"
        Me.chkAttemptOpenCorrectIDVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAttemptOpenCorrectIDVersion.Size = New System.Drawing.Size(229, 36)
        Me.chkAttemptOpenCorrectIDVersion.TabIndex = 8
        Me.chkAttemptOpenCorrectIDVersion.Text = "Open the correct version of InDesign (recommended)"
        Me.chkAttemptOpenCorrectIDVersion.UseVisualStyleBackColor = False
        '
        'chkPreferShrinkFirst
        '
        Me.chkPreferShrinkFirst.BackColor = System.Drawing.SystemColors.Control
        Me.chkPreferShrinkFirst.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPreferShrinkFirst.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPreferShrinkFirst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPreferShrinkFirst.Location = New System.Drawing.Point(13, 159)
        Me.chkPreferShrinkFirst.Name = "chkPreferShrinkFirst"
        Me.chkPreferShrinkFirst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPreferShrinkFirst.Size = New System.Drawing.Size(229, 36)
        Me.chkPreferShrinkFirst.TabIndex = 4
        Me.chkPreferShrinkFirst.Text = "Shrink paragraphs before expanding whenever possible (slower but better)"
        Me.chkPreferShrinkFirst.UseVisualStyleBackColor = False
        '
        'chkAutoColBalance
        '
        Me.chkAutoColBalance.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoColBalance.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutoColBalance.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoColBalance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoColBalance.Location = New System.Drawing.Point(13, 114)
        Me.chkAutoColBalance.Name = "chkAutoColBalance"
        Me.chkAutoColBalance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutoColBalance.Size = New System.Drawing.Size(229, 36)
        Me.chkAutoColBalance.TabIndex = 3
        Me.chkAutoColBalance.Text = "Balance columns automatically - setting does not affect custom layout jobs"
        Me.chkAutoColBalance.UseVisualStyleBackColor = False
        '
        'chkValidateHeadersWhenValidatingPage
        '
        Me.chkValidateHeadersWhenValidatingPage.BackColor = System.Drawing.SystemColors.Control
        Me.chkValidateHeadersWhenValidatingPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkValidateHeadersWhenValidatingPage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkValidateHeadersWhenValidatingPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkValidateHeadersWhenValidatingPage.Location = New System.Drawing.Point(13, 68)
        Me.chkValidateHeadersWhenValidatingPage.Name = "chkValidateHeadersWhenValidatingPage"
        Me.chkValidateHeadersWhenValidatingPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkValidateHeadersWhenValidatingPage.Size = New System.Drawing.Size(229, 36)
        Me.chkValidateHeadersWhenValidatingPage.TabIndex = 2
        Me.chkValidateHeadersWhenValidatingPage.Text = "Validate &headers whenever validating pages (highly recommended)"
        Me.chkValidateHeadersWhenValidatingPage.UseVisualStyleBackColor = False
        '
        'chkValidateAfterShrinkExpand
        '
        Me.chkValidateAfterShrinkExpand.BackColor = System.Drawing.SystemColors.Control
        Me.chkValidateAfterShrinkExpand.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkValidateAfterShrinkExpand.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkValidateAfterShrinkExpand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkValidateAfterShrinkExpand.Location = New System.Drawing.Point(13, 19)
        Me.chkValidateAfterShrinkExpand.Name = "chkValidateAfterShrinkExpand"
        Me.chkValidateAfterShrinkExpand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkValidateAfterShrinkExpand.Size = New System.Drawing.Size(229, 36)
        Me.chkValidateAfterShrinkExpand.TabIndex = 1
        Me.chkValidateAfterShrinkExpand.Text = "&Validate notes on page after every Shrink/Expand operation."
        Me.chkValidateAfterShrinkExpand.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(396, 461)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(105, 23)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'groupBox1
        '
        Me.groupBox1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.groupBox1.Controls.Add(Me.tableLayoutPanel3)
        Me.groupBox1.Location = New System.Drawing.Point(257, 248)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(247, 207)
        Me.groupBox1.TabIndex = 6
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Proxy Settings (blank for none)"
        '
        'tableLayoutPanel3
        '
        Me.tableLayoutPanel3.AutoSize = True
        Me.tableLayoutPanel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tableLayoutPanel3.ColumnCount = 1
        Me.tableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanel3.Controls.Add(Me.flowLayoutPanel2, 0, 1)
        Me.tableLayoutPanel3.Controls.Add(Me.flowLayoutPanel1, 0, 0)
        Me.tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel3.Location = New System.Drawing.Point(3, 16)
        Me.tableLayoutPanel3.Name = "tableLayoutPanel3"
        Me.tableLayoutPanel3.RowCount = 2
        Me.tableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel3.Size = New System.Drawing.Size(241, 188)
        Me.tableLayoutPanel3.TabIndex = 1
        '
        'flowLayoutPanel2
        '
        Me.flowLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flowLayoutPanel2.AutoSize = True
        Me.flowLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flowLayoutPanel2.Controls.Add(Me.label4)
        Me.flowLayoutPanel2.Controls.Add(Me.uiProxyUsername)
        Me.flowLayoutPanel2.Controls.Add(Me.label5)
        Me.flowLayoutPanel2.Controls.Add(Me.uiProxyPassword)
        Me.flowLayoutPanel2.Location = New System.Drawing.Point(3, 61)
        Me.flowLayoutPanel2.Name = "flowLayoutPanel2"
        Me.flowLayoutPanel2.Size = New System.Drawing.Size(235, 124)
        Me.flowLayoutPanel2.TabIndex = 1
        '
        'label4
        '
        Me.label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(3, 6)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(59, 14)
        Me.label4.TabIndex = 0
        Me.label4.Text = "Username:"
        '
        'uiProxyUsername
        '
        Me.uiProxyUsername.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.uiProxyUsername.Location = New System.Drawing.Point(68, 3)
        Me.uiProxyUsername.Name = "uiProxyUsername"
        Me.uiProxyUsername.Size = New System.Drawing.Size(155, 20)
        Me.uiProxyUsername.TabIndex = 14
        '
        'label5
        '
        Me.label5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(3, 32)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(60, 14)
        Me.label5.TabIndex = 2
        Me.label5.Text = "Password:"
        '
        'uiProxyPassword
        '
        Me.uiProxyPassword.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.uiProxyPassword.Location = New System.Drawing.Point(69, 29)
        Me.uiProxyPassword.Name = "uiProxyPassword"
        Me.uiProxyPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.uiProxyPassword.Size = New System.Drawing.Size(154, 20)
        Me.uiProxyPassword.TabIndex = 15
        '
        'flowLayoutPanel1
        '
        Me.flowLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flowLayoutPanel1.AutoSize = True
        Me.flowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flowLayoutPanel1.Controls.Add(Me.label2)
        Me.flowLayoutPanel1.Controls.Add(Me.uiProxyHost)
        Me.flowLayoutPanel1.Controls.Add(Me.label3)
        Me.flowLayoutPanel1.Controls.Add(Me.uiProxyPort)
        Me.flowLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.flowLayoutPanel1.Name = "flowLayoutPanel1"
        Me.flowLayoutPanel1.Size = New System.Drawing.Size(235, 52)
        Me.flowLayoutPanel1.TabIndex = 0
        '
        'label2
        '
        Me.label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(3, 6)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(32, 14)
        Me.label2.TabIndex = 0
        Me.label2.Text = "Host:"
        '
        'uiProxyHost
        '
        Me.uiProxyHost.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.uiProxyHost.Location = New System.Drawing.Point(41, 3)
        Me.uiProxyHost.Name = "uiProxyHost"
        Me.uiProxyHost.Size = New System.Drawing.Size(182, 20)
        Me.uiProxyHost.TabIndex = 12
        '
        'label3
        '
        Me.label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(3, 32)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(118, 14)
        Me.label3.TabIndex = 2
        Me.label3.Text = "Port (blank for default):"
        '
        'uiProxyPort
        '
        Me.uiProxyPort.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.uiProxyPort.Location = New System.Drawing.Point(127, 29)
        Me.uiProxyPort.Name = "uiProxyPort"
        Me.uiProxyPort.Size = New System.Drawing.Size(96, 20)
        Me.uiProxyPort.TabIndex = 13
        '
        'GroupBoxOptionFiguresFolder
        '
        Me.GroupBoxOptionFiguresFolder.Controls.Add(Me.ButtonBrowse)
        Me.GroupBoxOptionFiguresFolder.Controls.Add(Me.TextBoxOptionalFigFolder)
        Me.GroupBoxOptionFiguresFolder.Location = New System.Drawing.Point(6, 248)
        Me.GroupBoxOptionFiguresFolder.Name = "GroupBoxOptionFiguresFolder"
        Me.GroupBoxOptionFiguresFolder.Size = New System.Drawing.Size(242, 201)
        Me.GroupBoxOptionFiguresFolder.TabIndex = 7
        Me.GroupBoxOptionFiguresFolder.TabStop = False
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonBrowse.Location = New System.Drawing.Point(106, 70)
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.Size = New System.Drawing.Size(122, 23)
        Me.ButtonBrowse.TabIndex = 21
        Me.ButtonBrowse.Text = "Browse"
        Me.ButtonBrowse.UseVisualStyleBackColor = False
        '
        'TextBoxOptionalFigFolder
        '
        Me.TextBoxOptionalFigFolder.Location = New System.Drawing.Point(13, 31)
        Me.TextBoxOptionalFigFolder.Name = "TextBoxOptionalFigFolder"
        Me.TextBoxOptionalFigFolder.ReadOnly = True
        Me.TextBoxOptionalFigFolder.Size = New System.Drawing.Size(215, 20)
        Me.TextBoxOptionalFigFolder.TabIndex = 10
        '
        'CheckBoxOptionFiguresFolder
        '
        Me.CheckBoxOptionFiguresFolder.AutoSize = True
        Me.CheckBoxOptionFiguresFolder.Location = New System.Drawing.Point(19, 246)
        Me.CheckBoxOptionFiguresFolder.Name = "CheckBoxOptionFiguresFolder"
        Me.CheckBoxOptionFiguresFolder.Size = New System.Drawing.Size(137, 18)
        Me.CheckBoxOptionFiguresFolder.TabIndex = 9
        Me.CheckBoxOptionFiguresFolder.Text = "Optional Figures Folder"
        Me.CheckBoxOptionFiguresFolder.UseVisualStyleBackColor = True
        '
        'chkUpdateGutterRuleWhenValidating
        '
        Me.chkUpdateGutterRuleWhenValidating.BackColor = System.Drawing.SystemColors.Control
        Me.chkUpdateGutterRuleWhenValidating.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUpdateGutterRuleWhenValidating.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUpdateGutterRuleWhenValidating.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUpdateGutterRuleWhenValidating.Location = New System.Drawing.Point(269, 114)
        Me.chkUpdateGutterRuleWhenValidating.Name = "chkUpdateGutterRuleWhenValidating"
        Me.chkUpdateGutterRuleWhenValidating.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUpdateGutterRuleWhenValidating.Size = New System.Drawing.Size(229, 36)
        Me.chkUpdateGutterRuleWhenValidating.TabIndex = 7
        Me.chkUpdateGutterRuleWhenValidating.Text = "Update gutter rule when validating a single page"
        Me.chkUpdateGutterRuleWhenValidating.UseVisualStyleBackColor = False
        '
        'FrmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(516, 491)
        Me.Controls.Add(Me.CheckBoxOptionFiguresFolder)
        Me.Controls.Add(Me.GroupBoxOptionFiguresFolder)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdClose)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(410, 203)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOptions"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publishing Assistant Options"
        Me.TopMost = True
        Me.Frame1.ResumeLayout(False)
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.tableLayoutPanel3.ResumeLayout(False)
        Me.tableLayoutPanel3.PerformLayout()
        Me.flowLayoutPanel2.ResumeLayout(False)
        Me.flowLayoutPanel2.PerformLayout()
        Me.flowLayoutPanel1.ResumeLayout(False)
        Me.flowLayoutPanel1.PerformLayout()
        Me.GroupBoxOptionFiguresFolder.ResumeLayout(False)
        Me.GroupBoxOptionFiguresFolder.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents tableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Private WithEvents flowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents uiProxyUsername As System.Windows.Forms.TextBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents uiProxyPassword As System.Windows.Forms.TextBox
    Private WithEvents flowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents uiProxyHost As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents uiProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxOptionFiguresFolder As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxOptionalFigFolder As System.Windows.Forms.TextBox
    Public WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents CheckBoxOptionFiguresFolder As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Public WithEvents chkUpdateHeaderWhenValidating As CheckBox
    Public WithEvents chkAttemptOpenCorrectIDVersion As CheckBox
    Public WithEvents chkUpdateGutterRuleWhenValidating As CheckBox
#End Region
End Class
End Namespace
