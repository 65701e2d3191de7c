Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCustomPageLayout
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
    Me.TimerClose = New System.Windows.Forms.Timer(Me.components)
    Me.cmdCancel = New System.Windows.Forms.Button()
    Me.cmdOK = New System.Windows.Forms.Button()
    Me.ButtonAddFrame = New System.Windows.Forms.Button()
    Me.ButtonImport = New System.Windows.Forms.Button()
    Me.PanelPage = New System.Windows.Forms.Panel()
    Me.PanelTextArea = New System.Windows.Forms.Panel()
    Me.LabelPageLayout = New System.Windows.Forms.Label()
    Me.ppPageHeight = New System.Windows.Forms.TextBox()
    Me.LabelppPageHeight = New System.Windows.Forms.LinkLabel()
    Me.LabelppPageWidth = New System.Windows.Forms.LinkLabel()
    Me.ppPageWidth = New System.Windows.Forms.TextBox()
    Me.ppMarginBottom = New System.Windows.Forms.TextBox()
    Me.LabelppMarginBottom = New System.Windows.Forms.LinkLabel()
    Me.LabelppMarginTop = New System.Windows.Forms.LinkLabel()
    Me.ppMarginTop = New System.Windows.Forms.TextBox()
    Me.ppMarginOutside = New System.Windows.Forms.TextBox()
    Me.ppMarginInside = New System.Windows.Forms.TextBox()
    Me.GroupBoxPageMargins = New System.Windows.Forms.GroupBox()
    Me.LabelppMarginOutside = New System.Windows.Forms.LinkLabel()
    Me.LabelppMarginInside = New System.Windows.Forms.LinkLabel()
    Me.GroupBoxPageSize = New System.Windows.Forms.GroupBox()
    Me.CheckBoxMirrorPages = New System.Windows.Forms.CheckBox()
    Me.CheckBoxManualSidebars = New System.Windows.Forms.CheckBox()
    Me.ButtonEditSbarFrame = New System.Windows.Forms.Button()
    Me.ListBoxFrames = New System.Windows.Forms.ListBox()
    Me.LabelFrameDefinitions = New System.Windows.Forms.Label()
    Me.ButtonDeleteFrame = New System.Windows.Forms.Button()
    Me.ButtonRenameFrame = New System.Windows.Forms.Button()
    Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
    Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
    Me.FlowLayoutPanel4 = New System.Windows.Forms.FlowLayoutPanel()
    Me.FlowLayoutPanel5 = New System.Windows.Forms.FlowLayoutPanel()
    Me.ButtonMoveUp = New System.Windows.Forms.Button()
    Me.ButtonMoveDown = New System.Windows.Forms.Button()
    Me.PanelPage.SuspendLayout
    Me.GroupBoxPageMargins.SuspendLayout
    Me.GroupBoxPageSize.SuspendLayout
    Me.FlowLayoutPanel1.SuspendLayout
    Me.FlowLayoutPanel2.SuspendLayout
    Me.TableLayoutPanel1.SuspendLayout
    Me.FlowLayoutPanel3.SuspendLayout
    Me.FlowLayoutPanel4.SuspendLayout
    Me.FlowLayoutPanel5.SuspendLayout
    Me.SuspendLayout
    '
    'TimerClose
    '
    '
    'cmdCancel
    '
    Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
    Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!,System.Drawing.FontStyle.Regular,System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdCancel.Location = New System.Drawing.Point(117, 3)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.Size = New System.Drawing.Size(108, 26)
    Me.cmdCancel.TabIndex = 10
    Me.cmdCancel.Text = "&Cancel"
    Me.cmdCancel.UseVisualStyleBackColor = false
    '
    'cmdOK
    '
    Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
    Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!,System.Drawing.FontStyle.Regular,System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdOK.Location = New System.Drawing.Point(3, 3)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.Size = New System.Drawing.Size(108, 26)
    Me.cmdOK.TabIndex = 9
    Me.cmdOK.Text = "&OK"
    Me.cmdOK.UseVisualStyleBackColor = false
    '
    'ButtonAddFrame
    '
    Me.ButtonAddFrame.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonAddFrame.Cursor = System.Windows.Forms.Cursors.Default
    Me.ButtonAddFrame.Font = New System.Drawing.Font("Arial", 8!,System.Drawing.FontStyle.Regular,System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.ButtonAddFrame.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ButtonAddFrame.Location = New System.Drawing.Point(3, 3)
    Me.ButtonAddFrame.Name = "ButtonAddFrame"
    Me.ButtonAddFrame.Size = New System.Drawing.Size(108, 26)
    Me.ButtonAddFrame.TabIndex = 11
    Me.ButtonAddFrame.Text = "Add Frame"
    Me.ButtonAddFrame.UseVisualStyleBackColor = false
    '
    'ButtonImport
    '
    Me.ButtonImport.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonImport.Cursor = System.Windows.Forms.Cursors.Default
    Me.ButtonImport.Font = New System.Drawing.Font("Arial", 8!,System.Drawing.FontStyle.Regular,System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.ButtonImport.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ButtonImport.Location = New System.Drawing.Point(117, 3)
    Me.ButtonImport.Name = "ButtonImport"
    Me.ButtonImport.Size = New System.Drawing.Size(108, 26)
    Me.ButtonImport.TabIndex = 12
    Me.ButtonImport.Text = "Import"
    Me.ButtonImport.UseVisualStyleBackColor = false
    '
    'PanelPage
    '
    Me.PanelPage.BackColor = System.Drawing.Color.White
    Me.PanelPage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
    Me.PanelPage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PanelPage.Controls.Add(Me.PanelTextArea)
    Me.PanelPage.ForeColor = System.Drawing.SystemColors.Window
    Me.PanelPage.Location = New System.Drawing.Point(0, 20)
    Me.PanelPage.Margin = New System.Windows.Forms.Padding(0)
    Me.PanelPage.Name = "PanelPage"
    Me.PanelPage.Padding = New System.Windows.Forms.Padding(0, 0, 26, 0)
    Me.PanelPage.Size = New System.Drawing.Size(472, 605)
    Me.PanelPage.TabIndex = 13
    '
    'PanelTextArea
    '
    Me.PanelTextArea.BackColor = System.Drawing.Color.White
    Me.PanelTextArea.ForeColor = System.Drawing.SystemColors.ControlLightLight
    Me.PanelTextArea.Location = New System.Drawing.Point(12, 22)
    Me.PanelTextArea.Margin = New System.Windows.Forms.Padding(0)
    Me.PanelTextArea.Name = "PanelTextArea"
    Me.PanelTextArea.Size = New System.Drawing.Size(425, 535)
    Me.PanelTextArea.TabIndex = 9
    '
    'LabelPageLayout
    '
    Me.LabelPageLayout.Location = New System.Drawing.Point(3, 0)
    Me.LabelPageLayout.Name = "LabelPageLayout"
    Me.LabelPageLayout.Size = New System.Drawing.Size(392, 20)
    Me.LabelPageLayout.TabIndex = 14
    Me.LabelPageLayout.Text = "Right Page Layout"
    Me.LabelPageLayout.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'ppPageHeight
    '
    Me.ppPageHeight.Font = New System.Drawing.Font("Arial", 9!)
    Me.ppPageHeight.Location = New System.Drawing.Point(83, 42)
    Me.ppPageHeight.Margin = New System.Windows.Forms.Padding(2)
    Me.ppPageHeight.Name = "ppPageHeight"
    Me.ppPageHeight.Size = New System.Drawing.Size(132, 21)
    Me.ppPageHeight.TabIndex = 82
    Me.ppPageHeight.WordWrap = false
    '
    'LabelppPageHeight
    '
    Me.LabelppPageHeight.AutoSize = true
    Me.LabelppPageHeight.Font = New System.Drawing.Font("Tahoma", 8.25!)
    Me.LabelppPageHeight.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.LabelppPageHeight.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.LabelppPageHeight.Location = New System.Drawing.Point(22, 46)
    Me.LabelppPageHeight.Margin = New System.Windows.Forms.Padding(2)
    Me.LabelppPageHeight.Name = "LabelppPageHeight"
    Me.LabelppPageHeight.Size = New System.Drawing.Size(38, 13)
    Me.LabelppPageHeight.TabIndex = 85
    Me.LabelppPageHeight.TabStop = true
    Me.LabelppPageHeight.Text = "Height"
    '
    'LabelppPageWidth
    '
    Me.LabelppPageWidth.AutoSize = true
    Me.LabelppPageWidth.Font = New System.Drawing.Font("Tahoma", 8.25!)
    Me.LabelppPageWidth.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.LabelppPageWidth.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.LabelppPageWidth.Location = New System.Drawing.Point(22, 21)
    Me.LabelppPageWidth.Margin = New System.Windows.Forms.Padding(2)
    Me.LabelppPageWidth.Name = "LabelppPageWidth"
    Me.LabelppPageWidth.Size = New System.Drawing.Size(35, 13)
    Me.LabelppPageWidth.TabIndex = 84
    Me.LabelppPageWidth.TabStop = true
    Me.LabelppPageWidth.Text = "Width"
    '
    'ppPageWidth
    '
    Me.ppPageWidth.Font = New System.Drawing.Font("Arial", 9!)
    Me.ppPageWidth.Location = New System.Drawing.Point(83, 18)
    Me.ppPageWidth.Margin = New System.Windows.Forms.Padding(2)
    Me.ppPageWidth.Name = "ppPageWidth"
    Me.ppPageWidth.Size = New System.Drawing.Size(132, 21)
    Me.ppPageWidth.TabIndex = 81
    Me.ppPageWidth.WordWrap = false
    '
    'ppMarginBottom
    '
    Me.ppMarginBottom.Font = New System.Drawing.Font("Arial", 9!)
    Me.ppMarginBottom.Location = New System.Drawing.Point(83, 42)
    Me.ppMarginBottom.Margin = New System.Windows.Forms.Padding(2)
    Me.ppMarginBottom.Name = "ppMarginBottom"
    Me.ppMarginBottom.Size = New System.Drawing.Size(132, 21)
    Me.ppMarginBottom.TabIndex = 87
    Me.ppMarginBottom.WordWrap = false
    '
    'LabelppMarginBottom
    '
    Me.LabelppMarginBottom.AutoSize = true
    Me.LabelppMarginBottom.Font = New System.Drawing.Font("Tahoma", 8.25!)
    Me.LabelppMarginBottom.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.LabelppMarginBottom.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.LabelppMarginBottom.Location = New System.Drawing.Point(22, 46)
    Me.LabelppMarginBottom.Margin = New System.Windows.Forms.Padding(2)
    Me.LabelppMarginBottom.Name = "LabelppMarginBottom"
    Me.LabelppMarginBottom.Size = New System.Drawing.Size(41, 13)
    Me.LabelppMarginBottom.TabIndex = 90
    Me.LabelppMarginBottom.TabStop = true
    Me.LabelppMarginBottom.Text = "Bottom"
    '
    'LabelppMarginTop
    '
    Me.LabelppMarginTop.AutoSize = true
    Me.LabelppMarginTop.Font = New System.Drawing.Font("Tahoma", 8.25!)
    Me.LabelppMarginTop.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.LabelppMarginTop.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.LabelppMarginTop.Location = New System.Drawing.Point(22, 21)
    Me.LabelppMarginTop.Margin = New System.Windows.Forms.Padding(2)
    Me.LabelppMarginTop.Name = "LabelppMarginTop"
    Me.LabelppMarginTop.Size = New System.Drawing.Size(25, 13)
    Me.LabelppMarginTop.TabIndex = 89
    Me.LabelppMarginTop.TabStop = true
    Me.LabelppMarginTop.Text = "Top"
    '
    'ppMarginTop
    '
    Me.ppMarginTop.Font = New System.Drawing.Font("Arial", 9!)
    Me.ppMarginTop.Location = New System.Drawing.Point(83, 18)
    Me.ppMarginTop.Margin = New System.Windows.Forms.Padding(2)
    Me.ppMarginTop.Name = "ppMarginTop"
    Me.ppMarginTop.Size = New System.Drawing.Size(132, 21)
    Me.ppMarginTop.TabIndex = 86
    Me.ppMarginTop.WordWrap = false
    '
    'ppMarginOutside
    '
    Me.ppMarginOutside.Font = New System.Drawing.Font("Arial", 9!)
    Me.ppMarginOutside.Location = New System.Drawing.Point(83, 90)
    Me.ppMarginOutside.Margin = New System.Windows.Forms.Padding(2)
    Me.ppMarginOutside.Name = "ppMarginOutside"
    Me.ppMarginOutside.Size = New System.Drawing.Size(132, 21)
    Me.ppMarginOutside.TabIndex = 92
    Me.ppMarginOutside.WordWrap = false
    '
    'ppMarginInside
    '
    Me.ppMarginInside.Font = New System.Drawing.Font("Arial", 9!)
    Me.ppMarginInside.Location = New System.Drawing.Point(83, 66)
    Me.ppMarginInside.Margin = New System.Windows.Forms.Padding(2)
    Me.ppMarginInside.Name = "ppMarginInside"
    Me.ppMarginInside.Size = New System.Drawing.Size(132, 21)
    Me.ppMarginInside.TabIndex = 91
    Me.ppMarginInside.WordWrap = false
    '
    'GroupBoxPageMargins
    '
    Me.GroupBoxPageMargins.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.GroupBoxPageMargins.Controls.Add(Me.ppMarginOutside)
    Me.GroupBoxPageMargins.Controls.Add(Me.LabelppMarginOutside)
    Me.GroupBoxPageMargins.Controls.Add(Me.LabelppMarginInside)
    Me.GroupBoxPageMargins.Controls.Add(Me.ppMarginInside)
    Me.GroupBoxPageMargins.Controls.Add(Me.ppMarginBottom)
    Me.GroupBoxPageMargins.Controls.Add(Me.LabelppMarginBottom)
    Me.GroupBoxPageMargins.Controls.Add(Me.LabelppMarginTop)
    Me.GroupBoxPageMargins.Controls.Add(Me.ppMarginTop)
    Me.GroupBoxPageMargins.Font = New System.Drawing.Font("Arial", 9!,System.Drawing.FontStyle.Italic,System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.GroupBoxPageMargins.Location = New System.Drawing.Point(3, 462)
    Me.GroupBoxPageMargins.Name = "GroupBoxPageMargins"
    Me.GroupBoxPageMargins.Size = New System.Drawing.Size(231, 122)
    Me.GroupBoxPageMargins.TabIndex = 95
    Me.GroupBoxPageMargins.TabStop = false
    Me.GroupBoxPageMargins.Text = "Page Margins"
    '
    'LabelppMarginOutside
    '
    Me.LabelppMarginOutside.AutoSize = true
    Me.LabelppMarginOutside.Font = New System.Drawing.Font("Tahoma", 8.25!)
    Me.LabelppMarginOutside.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.LabelppMarginOutside.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.LabelppMarginOutside.Location = New System.Drawing.Point(22, 94)
    Me.LabelppMarginOutside.Margin = New System.Windows.Forms.Padding(2)
    Me.LabelppMarginOutside.Name = "LabelppMarginOutside"
    Me.LabelppMarginOutside.Size = New System.Drawing.Size(44, 13)
    Me.LabelppMarginOutside.TabIndex = 94
    Me.LabelppMarginOutside.TabStop = true
    Me.LabelppMarginOutside.Text = "Outside"
    '
    'LabelppMarginInside
    '
    Me.LabelppMarginInside.AutoSize = true
    Me.LabelppMarginInside.Font = New System.Drawing.Font("Tahoma", 8.25!)
    Me.LabelppMarginInside.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    Me.LabelppMarginInside.LinkColor = System.Drawing.SystemColors.HotTrack
    Me.LabelppMarginInside.Location = New System.Drawing.Point(22, 70)
    Me.LabelppMarginInside.Margin = New System.Windows.Forms.Padding(2)
    Me.LabelppMarginInside.Name = "LabelppMarginInside"
    Me.LabelppMarginInside.Size = New System.Drawing.Size(36, 13)
    Me.LabelppMarginInside.TabIndex = 93
    Me.LabelppMarginInside.TabStop = true
    Me.LabelppMarginInside.Text = "Inside"
    '
    'GroupBoxPageSize
    '
    Me.GroupBoxPageSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.GroupBoxPageSize.Controls.Add(Me.ppPageHeight)
    Me.GroupBoxPageSize.Controls.Add(Me.LabelppPageHeight)
    Me.GroupBoxPageSize.Controls.Add(Me.LabelppPageWidth)
    Me.GroupBoxPageSize.Controls.Add(Me.ppPageWidth)
    Me.GroupBoxPageSize.Font = New System.Drawing.Font("Arial", 9!,System.Drawing.FontStyle.Italic,System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.GroupBoxPageSize.Location = New System.Drawing.Point(3, 381)
    Me.GroupBoxPageSize.Name = "GroupBoxPageSize"
    Me.GroupBoxPageSize.Size = New System.Drawing.Size(231, 75)
    Me.GroupBoxPageSize.TabIndex = 96
    Me.GroupBoxPageSize.TabStop = false
    Me.GroupBoxPageSize.Text = "Page Size"
    '
    'CheckBoxMirrorPages
    '
    Me.CheckBoxMirrorPages.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.CheckBoxMirrorPages.Font = New System.Drawing.Font("Tahoma", 8.25!)
    Me.CheckBoxMirrorPages.Location = New System.Drawing.Point(3, 358)
    Me.CheckBoxMirrorPages.Name = "CheckBoxMirrorPages"
    Me.CheckBoxMirrorPages.Size = New System.Drawing.Size(231, 17)
    Me.CheckBoxMirrorPages.TabIndex = 97
    Me.CheckBoxMirrorPages.Text = "Mirror Pages"
    Me.CheckBoxMirrorPages.UseVisualStyleBackColor = true
    '
    'CheckBoxManualSidebars
    '
    Me.CheckBoxManualSidebars.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.CheckBoxManualSidebars.Font = New System.Drawing.Font("Tahoma", 7.8!,System.Drawing.FontStyle.Italic,System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.CheckBoxManualSidebars.Location = New System.Drawing.Point(3, 590)
    Me.CheckBoxManualSidebars.Name = "CheckBoxManualSidebars"
    Me.CheckBoxManualSidebars.Size = New System.Drawing.Size(121, 17)
    Me.CheckBoxManualSidebars.TabIndex = 99
    Me.CheckBoxManualSidebars.Text = "Manual Sidebars"
    Me.CheckBoxManualSidebars.UseVisualStyleBackColor = true
    '
    'ButtonEditSbarFrame
    '
    Me.ButtonEditSbarFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.ButtonEditSbarFrame.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonEditSbarFrame.Cursor = System.Windows.Forms.Cursors.Default
    Me.ButtonEditSbarFrame.Font = New System.Drawing.Font("Arial", 8!,System.Drawing.FontStyle.Regular,System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.ButtonEditSbarFrame.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ButtonEditSbarFrame.Location = New System.Drawing.Point(130, 590)
    Me.ButtonEditSbarFrame.Name = "ButtonEditSbarFrame"
    Me.ButtonEditSbarFrame.Size = New System.Drawing.Size(108, 26)
    Me.ButtonEditSbarFrame.TabIndex = 100
    Me.ButtonEditSbarFrame.Text = "Edit Sbar Frame"
    Me.ButtonEditSbarFrame.UseVisualStyleBackColor = false
    '
    'ListBoxFrames
    '
    Me.ListBoxFrames.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.ListBoxFrames.FormattingEnabled = true
    Me.ListBoxFrames.Location = New System.Drawing.Point(3, 23)
    Me.ListBoxFrames.Name = "ListBoxFrames"
    Me.ListBoxFrames.Size = New System.Drawing.Size(231, 329)
    Me.ListBoxFrames.TabIndex = 101
    '
    'LabelFrameDefinitions
    '
    Me.LabelFrameDefinitions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.LabelFrameDefinitions.Location = New System.Drawing.Point(3, 0)
    Me.LabelFrameDefinitions.Name = "LabelFrameDefinitions"
    Me.LabelFrameDefinitions.Size = New System.Drawing.Size(234, 20)
    Me.LabelFrameDefinitions.TabIndex = 7
    Me.LabelFrameDefinitions.Text = "Frame Definitions"
    Me.LabelFrameDefinitions.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'ButtonDeleteFrame
    '
    Me.ButtonDeleteFrame.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonDeleteFrame.Enabled = false
    Me.ButtonDeleteFrame.Font = New System.Drawing.Font("Arial", 8!)
    Me.ButtonDeleteFrame.Location = New System.Drawing.Point(231, 3)
    Me.ButtonDeleteFrame.Name = "ButtonDeleteFrame"
    Me.ButtonDeleteFrame.Size = New System.Drawing.Size(108, 26)
    Me.ButtonDeleteFrame.TabIndex = 102
    Me.ButtonDeleteFrame.Text = "Delete Frame"
    Me.ButtonDeleteFrame.UseVisualStyleBackColor = false
    '
    'ButtonRenameFrame
    '
    Me.ButtonRenameFrame.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonRenameFrame.Enabled = false
    Me.ButtonRenameFrame.Font = New System.Drawing.Font("Arial", 8!)
    Me.ButtonRenameFrame.Location = New System.Drawing.Point(345, 3)
    Me.ButtonRenameFrame.Name = "ButtonRenameFrame"
    Me.ButtonRenameFrame.Size = New System.Drawing.Size(108, 26)
    Me.ButtonRenameFrame.TabIndex = 103
    Me.ButtonRenameFrame.Text = "Rename Frame"
    Me.ButtonRenameFrame.UseVisualStyleBackColor = false
    '
    'FlowLayoutPanel1
    '
    Me.FlowLayoutPanel1.AutoSize = true
    Me.FlowLayoutPanel1.Controls.Add(Me.LabelPageLayout)
    Me.FlowLayoutPanel1.Controls.Add(Me.PanelPage)
    Me.FlowLayoutPanel1.Location = New System.Drawing.Point(17, 17)
    Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
    Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
    Me.FlowLayoutPanel1.Size = New System.Drawing.Size(472, 614)
    Me.FlowLayoutPanel1.TabIndex = 104
    '
    'FlowLayoutPanel2
    '
    Me.FlowLayoutPanel2.Controls.Add(Me.LabelFrameDefinitions)
    Me.FlowLayoutPanel2.Controls.Add(Me.ListBoxFrames)
    Me.FlowLayoutPanel2.Controls.Add(Me.CheckBoxMirrorPages)
    Me.FlowLayoutPanel2.Controls.Add(Me.GroupBoxPageSize)
    Me.FlowLayoutPanel2.Controls.Add(Me.GroupBoxPageMargins)
    Me.FlowLayoutPanel2.Controls.Add(Me.CheckBoxManualSidebars)
    Me.FlowLayoutPanel2.Controls.Add(Me.ButtonEditSbarFrame)
    Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FlowLayoutPanel2.Location = New System.Drawing.Point(507, 17)
    Me.FlowLayoutPanel2.Margin = New System.Windows.Forms.Padding(2)
    Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
    Me.FlowLayoutPanel2.Size = New System.Drawing.Size(260, 614)
    Me.FlowLayoutPanel2.TabIndex = 105
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.ColumnCount = 3
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50!))
    Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel2, 1, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel1, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel3, 1, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel4, 0, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel5, 2, 0)
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(15)
    Me.TableLayoutPanel1.RowCount = 2
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(827, 688)
    Me.TableLayoutPanel1.TabIndex = 106
    '
    'FlowLayoutPanel3
    '
    Me.FlowLayoutPanel3.Controls.Add(Me.cmdOK)
    Me.FlowLayoutPanel3.Controls.Add(Me.cmdCancel)
    Me.FlowLayoutPanel3.Location = New System.Drawing.Point(507, 635)
    Me.FlowLayoutPanel3.Margin = New System.Windows.Forms.Padding(2)
    Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
    Me.FlowLayoutPanel3.Size = New System.Drawing.Size(260, 35)
    Me.FlowLayoutPanel3.TabIndex = 106
    '
    'FlowLayoutPanel4
    '
    Me.FlowLayoutPanel4.Controls.Add(Me.ButtonAddFrame)
    Me.FlowLayoutPanel4.Controls.Add(Me.ButtonImport)
    Me.FlowLayoutPanel4.Controls.Add(Me.ButtonDeleteFrame)
    Me.FlowLayoutPanel4.Controls.Add(Me.ButtonRenameFrame)
    Me.FlowLayoutPanel4.Location = New System.Drawing.Point(17, 635)
    Me.FlowLayoutPanel4.Margin = New System.Windows.Forms.Padding(2)
    Me.FlowLayoutPanel4.Name = "FlowLayoutPanel4"
    Me.FlowLayoutPanel4.Size = New System.Drawing.Size(486, 35)
    Me.FlowLayoutPanel4.TabIndex = 107
    '
    'FlowLayoutPanel5
    '
    Me.FlowLayoutPanel5.Controls.Add(Me.ButtonMoveUp)
    Me.FlowLayoutPanel5.Controls.Add(Me.ButtonMoveDown)
    Me.FlowLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FlowLayoutPanel5.Location = New System.Drawing.Point(772, 18)
    Me.FlowLayoutPanel5.Name = "FlowLayoutPanel5"
    Me.FlowLayoutPanel5.Size = New System.Drawing.Size(44, 612)
    Me.FlowLayoutPanel5.TabIndex = 108
    '
    'ButtonMoveUp
    '
    Me.ButtonMoveUp.FlatAppearance.BorderSize = 0
    Me.ButtonMoveUp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
    Me.ButtonMoveUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.ButtonMoveUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.ButtonMoveUp.Image = My.Resources.Resources.ArrowUpImage
    Me.ButtonMoveUp.Location = New System.Drawing.Point(3, 40)
    Me.ButtonMoveUp.Margin = New System.Windows.Forms.Padding(3, 40, 3, 40)
    Me.ButtonMoveUp.Name = "ButtonMoveUp"
    Me.ButtonMoveUp.Size = New System.Drawing.Size(41, 23)
    Me.ButtonMoveUp.TabIndex = 3
    Me.ButtonMoveUp.TabStop = false
    Me.ButtonMoveUp.UseVisualStyleBackColor = true
    '
    'ButtonMoveDown
    '
    Me.ButtonMoveDown.FlatAppearance.BorderSize = 0
    Me.ButtonMoveDown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
    Me.ButtonMoveDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
    Me.ButtonMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.ButtonMoveDown.Image = My.Resources.Resources.ArrowDownImage
    Me.ButtonMoveDown.Location = New System.Drawing.Point(3, 106)
    Me.ButtonMoveDown.Margin = New System.Windows.Forms.Padding(3, 3, 3, 40)
    Me.ButtonMoveDown.Name = "ButtonMoveDown"
    Me.ButtonMoveDown.Size = New System.Drawing.Size(41, 23)
    Me.ButtonMoveDown.TabIndex = 4
    Me.ButtonMoveDown.TabStop = false
    Me.ButtonMoveDown.UseVisualStyleBackColor = true
    '
    'FrmCustomPageLayout
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.AutoSize = true
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(838, 688)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.KeyPreview = true
    Me.Name = "FrmCustomPageLayout"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Custom Page Layout"
    Me.TopMost = true
    Me.PanelPage.ResumeLayout(false)
    Me.GroupBoxPageMargins.ResumeLayout(false)
    Me.GroupBoxPageMargins.PerformLayout
    Me.GroupBoxPageSize.ResumeLayout(false)
    Me.GroupBoxPageSize.PerformLayout
    Me.FlowLayoutPanel1.ResumeLayout(false)
    Me.FlowLayoutPanel2.ResumeLayout(false)
    Me.TableLayoutPanel1.ResumeLayout(false)
    Me.TableLayoutPanel1.PerformLayout
    Me.FlowLayoutPanel3.ResumeLayout(false)
    Me.FlowLayoutPanel4.ResumeLayout(false)
    Me.FlowLayoutPanel5.ResumeLayout(false)
    Me.ResumeLayout(false)

  End Sub

  Friend WithEvents TimerClose As System.Windows.Forms.Timer
  Public WithEvents cmdCancel As System.Windows.Forms.Button
  Public WithEvents cmdOK As System.Windows.Forms.Button
  Public WithEvents ButtonAddFrame As System.Windows.Forms.Button
  Public WithEvents ButtonImport As System.Windows.Forms.Button
  Friend WithEvents PanelPage As System.Windows.Forms.Panel = New System.Windows.Forms.Panel()
  Friend WithEvents PanelTextArea As System.Windows.Forms.Panel
  Friend WithEvents LabelPageLayout As System.Windows.Forms.Label
  Friend WithEvents ppPageHeight As System.Windows.Forms.TextBox
  Friend WithEvents LabelppPageHeight As System.Windows.Forms.LinkLabel
  Friend WithEvents LabelppPageWidth As System.Windows.Forms.LinkLabel
  Friend WithEvents ppPageWidth As System.Windows.Forms.TextBox
  Friend WithEvents ppMarginBottom As System.Windows.Forms.TextBox
  Friend WithEvents LabelppMarginBottom As System.Windows.Forms.LinkLabel
  Friend WithEvents LabelppMarginTop As System.Windows.Forms.LinkLabel
  Friend WithEvents ppMarginTop As System.Windows.Forms.TextBox
  Friend WithEvents ppMarginOutside As System.Windows.Forms.TextBox
  Friend WithEvents ppMarginInside As System.Windows.Forms.TextBox
  Friend WithEvents GroupBoxPageMargins As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBoxPageSize As System.Windows.Forms.GroupBox
  Friend WithEvents LabelppMarginOutside As System.Windows.Forms.LinkLabel
  Friend WithEvents LabelppMarginInside As System.Windows.Forms.LinkLabel
  Friend WithEvents CheckBoxMirrorPages As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBoxManualSidebars As System.Windows.Forms.CheckBox
  Public WithEvents ButtonEditSbarFrame As System.Windows.Forms.Button
  Friend WithEvents ListBoxFrames As System.Windows.Forms.ListBox
  Friend WithEvents LabelFrameDefinitions As System.Windows.Forms.Label
  Friend WithEvents ButtonDeleteFrame As System.Windows.Forms.Button
  Friend WithEvents ButtonRenameFrame As System.Windows.Forms.Button
  Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
  Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
  Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
  Friend WithEvents FlowLayoutPanel4 As System.Windows.Forms.FlowLayoutPanel
  Friend WithEvents FlowLayoutPanel5 As System.Windows.Forms.FlowLayoutPanel
  Friend WithEvents ButtonMoveUp As System.Windows.Forms.Button
  Friend WithEvents ButtonMoveDown As System.Windows.Forms.Button
  Private WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
