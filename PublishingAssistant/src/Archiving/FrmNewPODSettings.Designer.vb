Namespace PublishingAssistant.Archiving
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNewPODSettings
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
        Me.lblPageSize = New System.Windows.Forms.Label()
        Me.comboPageSize = New System.Windows.Forms.ComboBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblEdgeSpaceDescription = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtCurrentTopEdgeSpace = New System.Windows.Forms.TextBox()
        Me.txtNewTopEdgeSpace = New System.Windows.Forms.TextBox()
        Me.txtCurrentBottomEdgeSpace = New System.Windows.Forms.TextBox()
        Me.txtNewBottomEdgeSpace = New System.Windows.Forms.TextBox()
        Me.txtCurrentInsideEdgeSpace = New System.Windows.Forms.TextBox()
        Me.txtNewInsideEdgeSpace = New System.Windows.Forms.TextBox()
        Me.txtCurrentOutsideEdgeSpace = New System.Windows.Forms.TextBox()
        Me.txtNewOutsideEdgeSpace = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtCurrentOutsideMargin = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCurrentTopMargin = New System.Windows.Forms.TextBox()
        Me.txtCurrentBottomMargin = New System.Windows.Forms.TextBox()
        Me.txtCurrentInsideMargin = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtNewTopMargin = New System.Windows.Forms.TextBox()
        Me.txtNewBottomMargin = New System.Windows.Forms.TextBox()
        Me.txtNewInsideMargin = New System.Windows.Forms.TextBox()
        Me.txtNewOutsideMargin = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblX = New System.Windows.Forms.Label()
        Me.txtCustomHeight = New System.Windows.Forms.TextBox()
        Me.txtCustomWidth = New System.Windows.Forms.TextBox()
        Me.lblCustomPageSize = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPageSize
        '
        Me.lblPageSize.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblPageSize.AutoSize = True
        Me.lblPageSize.Location = New System.Drawing.Point(14, 74)
        Me.lblPageSize.Name = "lblPageSize"
        Me.lblPageSize.Size = New System.Drawing.Size(55, 13)
        Me.lblPageSize.TabIndex = 0
        Me.lblPageSize.Text = "Page Size"
        '
        'comboPageSize
        '
        Me.comboPageSize.AllowDrop = True
        Me.comboPageSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboPageSize.FormattingEnabled = True
        Me.comboPageSize.Location = New System.Drawing.Point(113, 71)
        Me.comboPageSize.Name = "comboPageSize"
        Me.comboPageSize.Size = New System.Drawing.Size(115, 21)
        Me.comboPageSize.TabIndex = 1
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdCancel)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdOK)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(12, 441)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(575, 29)
        Me.FlowLayoutPanel1.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(477, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(95, 23)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.CausesValidation = False
        Me.cmdOK.Location = New System.Drawing.Point(376, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(95, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblEdgeSpaceDescription
        '
        Me.lblEdgeSpaceDescription.AutoSize = True
        Me.lblEdgeSpaceDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEdgeSpaceDescription.Location = New System.Drawing.Point(14, 30)
        Me.lblEdgeSpaceDescription.Name = "lblEdgeSpaceDescription"
        Me.lblEdgeSpaceDescription.Size = New System.Drawing.Size(355, 13)
        Me.lblEdgeSpaceDescription.TabIndex = 2
        Me.lblEdgeSpaceDescription.Text = "You must have at least 5 mm of edge space on all four sides."
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(40, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Side"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(221, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Current Edge Space"
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(41, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(26, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Top"
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(34, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Bottom"
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(37, 85)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Inside"
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(33, 111)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Outside"
        '
        'txtCurrentTopEdgeSpace
        '
        Me.txtCurrentTopEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCurrentTopEdgeSpace.Location = New System.Drawing.Point(227, 36)
        Me.txtCurrentTopEdgeSpace.Name = "txtCurrentTopEdgeSpace"
        Me.txtCurrentTopEdgeSpace.ReadOnly = True
        Me.txtCurrentTopEdgeSpace.Size = New System.Drawing.Size(90, 20)
        Me.txtCurrentTopEdgeSpace.TabIndex = 10
        '
        'txtNewTopEdgeSpace
        '
        Me.txtNewTopEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtNewTopEdgeSpace.Location = New System.Drawing.Point(445, 36)
        Me.txtNewTopEdgeSpace.Name = "txtNewTopEdgeSpace"
        Me.txtNewTopEdgeSpace.Size = New System.Drawing.Size(90, 20)
        Me.txtNewTopEdgeSpace.TabIndex = 11
        '
        'txtCurrentBottomEdgeSpace
        '
        Me.txtCurrentBottomEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCurrentBottomEdgeSpace.Location = New System.Drawing.Point(227, 62)
        Me.txtCurrentBottomEdgeSpace.Name = "txtCurrentBottomEdgeSpace"
        Me.txtCurrentBottomEdgeSpace.ReadOnly = True
        Me.txtCurrentBottomEdgeSpace.Size = New System.Drawing.Size(90, 20)
        Me.txtCurrentBottomEdgeSpace.TabIndex = 12
        '
        'txtNewBottomEdgeSpace
        '
        Me.txtNewBottomEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtNewBottomEdgeSpace.Location = New System.Drawing.Point(445, 62)
        Me.txtNewBottomEdgeSpace.Name = "txtNewBottomEdgeSpace"
        Me.txtNewBottomEdgeSpace.Size = New System.Drawing.Size(90, 20)
        Me.txtNewBottomEdgeSpace.TabIndex = 13
        '
        'txtCurrentInsideEdgeSpace
        '
        Me.txtCurrentInsideEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCurrentInsideEdgeSpace.Location = New System.Drawing.Point(227, 88)
        Me.txtCurrentInsideEdgeSpace.Name = "txtCurrentInsideEdgeSpace"
        Me.txtCurrentInsideEdgeSpace.ReadOnly = True
        Me.txtCurrentInsideEdgeSpace.Size = New System.Drawing.Size(90, 20)
        Me.txtCurrentInsideEdgeSpace.TabIndex = 14
        '
        'txtNewInsideEdgeSpace
        '
        Me.txtNewInsideEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtNewInsideEdgeSpace.Location = New System.Drawing.Point(445, 88)
        Me.txtNewInsideEdgeSpace.Name = "txtNewInsideEdgeSpace"
        Me.txtNewInsideEdgeSpace.Size = New System.Drawing.Size(90, 20)
        Me.txtNewInsideEdgeSpace.TabIndex = 15
        '
        'txtCurrentOutsideEdgeSpace
        '
        Me.txtCurrentOutsideEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCurrentOutsideEdgeSpace.Location = New System.Drawing.Point(227, 114)
        Me.txtCurrentOutsideEdgeSpace.Name = "txtCurrentOutsideEdgeSpace"
        Me.txtCurrentOutsideEdgeSpace.ReadOnly = True
        Me.txtCurrentOutsideEdgeSpace.Size = New System.Drawing.Size(90, 20)
        Me.txtCurrentOutsideEdgeSpace.TabIndex = 16
        '
        'txtNewOutsideEdgeSpace
        '
        Me.txtNewOutsideEdgeSpace.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtNewOutsideEdgeSpace.Location = New System.Drawing.Point(445, 114)
        Me.txtNewOutsideEdgeSpace.Name = "txtNewOutsideEdgeSpace"
        Me.txtNewOutsideEdgeSpace.Size = New System.Drawing.Size(90, 20)
        Me.txtNewOutsideEdgeSpace.TabIndex = 17
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox1.Controls.Add(Me.lblEdgeSpaceDescription)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 197)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(571, 225)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Edge Space"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.ColumnCount = 5
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0005!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0005!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0005!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.9985!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.txtCurrentOutsideMargin, 1, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.Label7, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label6, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.Label5, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtNewTopEdgeSpace, 4, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtNewBottomEdgeSpace, 4, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.txtNewInsideEdgeSpace, 4, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.txtNewOutsideEdgeSpace, 4, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtCurrentTopEdgeSpace, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtCurrentBottomEdgeSpace, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.txtCurrentInsideEdgeSpace, 2, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.txtCurrentOutsideEdgeSpace, 2, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.Label8, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtCurrentTopMargin, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtCurrentBottomMargin, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.txtCurrentInsideMargin, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.Label9, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtNewTopMargin, 3, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtNewBottomMargin, 3, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.txtNewInsideMargin, 3, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.txtNewOutsideMargin, 3, 5)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(17, 77)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 6
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(545, 137)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'txtCurrentOutsideMargin
        '
        Me.txtCurrentOutsideMargin.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCurrentOutsideMargin.Location = New System.Drawing.Point(118, 114)
        Me.txtCurrentOutsideMargin.Name = "txtCurrentOutsideMargin"
        Me.txtCurrentOutsideMargin.ReadOnly = True
        Me.txtCurrentOutsideMargin.Size = New System.Drawing.Size(90, 20)
        Me.txtCurrentOutsideMargin.TabIndex = 23
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(444, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "New Edge Space"
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(123, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(81, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Current Margins"
        '
        'txtCurrentTopMargin
        '
        Me.txtCurrentTopMargin.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCurrentTopMargin.Location = New System.Drawing.Point(118, 36)
        Me.txtCurrentTopMargin.Name = "txtCurrentTopMargin"
        Me.txtCurrentTopMargin.ReadOnly = True
        Me.txtCurrentTopMargin.Size = New System.Drawing.Size(90, 20)
        Me.txtCurrentTopMargin.TabIndex = 20
        '
        'txtCurrentBottomMargin
        '
        Me.txtCurrentBottomMargin.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCurrentBottomMargin.Location = New System.Drawing.Point(118, 62)
        Me.txtCurrentBottomMargin.Name = "txtCurrentBottomMargin"
        Me.txtCurrentBottomMargin.ReadOnly = True
        Me.txtCurrentBottomMargin.Size = New System.Drawing.Size(90, 20)
        Me.txtCurrentBottomMargin.TabIndex = 21
        '
        'txtCurrentInsideMargin
        '
        Me.txtCurrentInsideMargin.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCurrentInsideMargin.Location = New System.Drawing.Point(118, 88)
        Me.txtCurrentInsideMargin.Name = "txtCurrentInsideMargin"
        Me.txtCurrentInsideMargin.ReadOnly = True
        Me.txtCurrentInsideMargin.Size = New System.Drawing.Size(90, 20)
        Me.txtCurrentInsideMargin.TabIndex = 22
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(346, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(69, 13)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "New Margins"
        '
        'txtNewTopMargin
        '
        Me.txtNewTopMargin.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtNewTopMargin.Location = New System.Drawing.Point(336, 36)
        Me.txtNewTopMargin.Name = "txtNewTopMargin"
        Me.txtNewTopMargin.Size = New System.Drawing.Size(90, 20)
        Me.txtNewTopMargin.TabIndex = 25
        '
        'txtNewBottomMargin
        '
        Me.txtNewBottomMargin.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtNewBottomMargin.Location = New System.Drawing.Point(336, 62)
        Me.txtNewBottomMargin.Name = "txtNewBottomMargin"
        Me.txtNewBottomMargin.Size = New System.Drawing.Size(90, 20)
        Me.txtNewBottomMargin.TabIndex = 26
        '
        'txtNewInsideMargin
        '
        Me.txtNewInsideMargin.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtNewInsideMargin.Location = New System.Drawing.Point(336, 88)
        Me.txtNewInsideMargin.Name = "txtNewInsideMargin"
        Me.txtNewInsideMargin.Size = New System.Drawing.Size(90, 20)
        Me.txtNewInsideMargin.TabIndex = 27
        '
        'txtNewOutsideMargin
        '
        Me.txtNewOutsideMargin.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtNewOutsideMargin.Location = New System.Drawing.Point(336, 114)
        Me.txtNewOutsideMargin.Name = "txtNewOutsideMargin"
        Me.txtNewOutsideMargin.Size = New System.Drawing.Size(90, 20)
        Me.txtNewOutsideMargin.TabIndex = 28
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblX)
        Me.GroupBox2.Controls.Add(Me.txtCustomHeight)
        Me.GroupBox2.Controls.Add(Me.txtCustomWidth)
        Me.GroupBox2.Controls.Add(Me.lblCustomPageSize)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.comboPageSize)
        Me.GroupBox2.Controls.Add(Me.lblPageSize)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(396, 169)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Page Size"
        '
        'lblX
        '
        Me.lblX.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(216, 128)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(12, 13)
        Me.lblX.TabIndex = 28
        Me.lblX.Text = "x"
        '
        'txtCustomHeight
        '
        Me.txtCustomHeight.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCustomHeight.Location = New System.Drawing.Point(239, 125)
        Me.txtCustomHeight.Name = "txtCustomHeight"
        Me.txtCustomHeight.Size = New System.Drawing.Size(90, 20)
        Me.txtCustomHeight.TabIndex = 27
        '
        'txtCustomWidth
        '
        Me.txtCustomWidth.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtCustomWidth.Location = New System.Drawing.Point(113, 125)
        Me.txtCustomWidth.Name = "txtCustomWidth"
        Me.txtCustomWidth.Size = New System.Drawing.Size(90, 20)
        Me.txtCustomWidth.TabIndex = 26
        '
        'lblCustomPageSize
        '
        Me.lblCustomPageSize.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblCustomPageSize.AutoSize = True
        Me.lblCustomPageSize.Location = New System.Drawing.Point(14, 128)
        Me.lblCustomPageSize.Name = "lblCustomPageSize"
        Me.lblCustomPageSize.Size = New System.Drawing.Size(93, 13)
        Me.lblCustomPageSize.TabIndex = 3
        Me.lblCustomPageSize.Text = "Custom Page Size"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(14, 30)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(122, 13)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Choose a page size."
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FrmNewPODSettings
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(599, 482)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "FrmNewPODSettings"
        Me.Text = "Print-On-Demand Settings"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPageSize As System.Windows.Forms.Label
    Friend WithEvents comboPageSize As System.Windows.Forms.ComboBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblEdgeSpaceDescription As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtCurrentTopEdgeSpace As System.Windows.Forms.TextBox
    Friend WithEvents txtNewTopEdgeSpace As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrentBottomEdgeSpace As System.Windows.Forms.TextBox
    Friend WithEvents txtNewBottomEdgeSpace As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrentInsideEdgeSpace As System.Windows.Forms.TextBox
    Friend WithEvents txtNewInsideEdgeSpace As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrentOutsideEdgeSpace As System.Windows.Forms.TextBox
    Friend WithEvents txtNewOutsideEdgeSpace As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtCurrentTopMargin As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrentBottomMargin As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrentInsideMargin As System.Windows.Forms.TextBox
    Friend WithEvents txtCurrentOutsideMargin As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtNewTopMargin As System.Windows.Forms.TextBox
    Friend WithEvents txtNewBottomMargin As System.Windows.Forms.TextBox
    Friend WithEvents txtNewInsideMargin As System.Windows.Forms.TextBox
    Friend WithEvents txtNewOutsideMargin As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents txtCustomHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtCustomWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblCustomPageSize As System.Windows.Forms.Label
End Class
End Namespace
