Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFrameDefinitions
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabMeasurements = New System.Windows.Forms.TabPage()
        Me.FlowLayoutPanel6 = New System.Windows.Forms.FlowLayoutPanel()
        Me.GroupBoxMargins = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelTop = New System.Windows.Forms.Label()
        Me.TextBoxTop = New System.Windows.Forms.TextBox()
        Me.LabelInside = New System.Windows.Forms.Label()
        Me.TextBoxInside = New System.Windows.Forms.TextBox()
        Me.LabelOutside = New System.Windows.Forms.Label()
        Me.TextBoxOutside = New System.Windows.Forms.TextBox()
        Me.LableBottom = New System.Windows.Forms.Label()
        Me.TextBoxBottom = New System.Windows.Forms.TextBox()
        Me.GroupBoxLayout = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelColumns = New System.Windows.Forms.Label()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelRuleAbove = New System.Windows.Forms.Label()
        Me.CheckBoxRuleAbove = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelWeight = New System.Windows.Forms.Label()
        Me.TextBoxGutter = New System.Windows.Forms.TextBox()
        Me.TextBoxWeight = New System.Windows.Forms.TextBox()
        Me.LabelGutter = New System.Windows.Forms.Label()
        Me.TableLayoutPanel13 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelBalance = New System.Windows.Forms.Label()
        Me.CheckBoxBalance = New System.Windows.Forms.CheckBox()
        Me.TabMarkers = New System.Windows.Forms.TabPage()
        Me.GroupBoxMarkers = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanel4 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ButtonMoveUp = New System.Windows.Forms.Button()
        Me.ButtonMoveDown = New System.Windows.Forms.Button()
        Me.ButtonGroup = New System.Windows.Forms.Button()
        Me.ButtonUngroup = New System.Windows.Forms.Button()
        Me.HtmlVirtualListControlOptions = New Paratext.Base.HtmlVirtualListControl()
        Me.HtmlVirtualListControlSelected = New Paratext.Base.HtmlVirtualListControl()
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ButtonMoveRight = New System.Windows.Forms.Button()
        Me.ButtonMoveLeft = New System.Windows.Forms.Button()
        Me.TabInteraction = New System.Windows.Forms.TabPage()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.GroupGlueFrames = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.ComboBoxGluePosition = New System.Windows.Forms.ComboBox()
        Me.LabelGlueSpace = New System.Windows.Forms.Label()
        Me.TextBoxGlueSpace = New System.Windows.Forms.TextBox()
        Me.ComboBoxGlueFrame = New System.Windows.Forms.ComboBox()
        Me.LabelGlueFrame = New System.Windows.Forms.Label()
        Me.LabelGluePosition = New System.Windows.Forms.Label()
        Me.GroupGrowFrames = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.TextBoxGrowSpace = New System.Windows.Forms.TextBox()
        Me.ComboBoxGrowFrame = New System.Windows.Forms.ComboBox()
        Me.LabelGrowFrame = New System.Windows.Forms.Label()
        Me.LabelGrowSpace = New System.Windows.Forms.Label()
        Me.ListBoxGrowFrames = New System.Windows.Forms.ListBox()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ButtonAddGrowFrame = New System.Windows.Forms.Button()
        Me.ButtonRemoveGrowFrame = New System.Windows.Forms.Button()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanel5 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel7 = New System.Windows.Forms.FlowLayoutPanel()
        Me.LabelActiveFrame = New System.Windows.Forms.Label()
        Me.ComboBoxActiveFrame = New System.Windows.Forms.ComboBox()
        Me.ErrorProviderValidation = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ComboBoxColumns = New System.Windows.Forms.ComboBox()
        Me.TabControl1.SuspendLayout()
        Me.TabMeasurements.SuspendLayout()
        Me.FlowLayoutPanel6.SuspendLayout()
        Me.GroupBoxMargins.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBoxLayout.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.TableLayoutPanel10.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.TableLayoutPanel12.SuspendLayout()
        Me.TableLayoutPanel13.SuspendLayout()
        Me.TabMarkers.SuspendLayout()
        Me.GroupBoxMarkers.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.FlowLayoutPanel4.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.TabInteraction.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.GroupGlueFrames.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupGrowFrames.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.FlowLayoutPanel5.SuspendLayout()
        Me.FlowLayoutPanel7.SuspendLayout()
        CType(Me.ErrorProviderValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.TabControl1.Controls.Add(Me.TabMeasurements)
        Me.TabControl1.Controls.Add(Me.TabMarkers)
        Me.TabControl1.Controls.Add(Me.TabInteraction)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControl1.ItemSize = New System.Drawing.Size(30, 120)
        Me.TabControl1.Location = New System.Drawing.Point(3, 38)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(856, 308)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 0
        '
        'TabMeasurements
        '
        Me.TabMeasurements.Controls.Add(Me.FlowLayoutPanel6)
        Me.TabMeasurements.Location = New System.Drawing.Point(124, 4)
        Me.TabMeasurements.Name = "TabMeasurements"
        Me.TabMeasurements.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMeasurements.Size = New System.Drawing.Size(728, 300)
        Me.TabMeasurements.TabIndex = 0
        Me.TabMeasurements.Text = "Measurements"
        Me.TabMeasurements.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel6
        '
        Me.FlowLayoutPanel6.AutoSize = True
        Me.FlowLayoutPanel6.Controls.Add(Me.GroupBoxMargins)
        Me.FlowLayoutPanel6.Controls.Add(Me.GroupBoxLayout)
        Me.FlowLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel6.Location = New System.Drawing.Point(3, 3)
        Me.FlowLayoutPanel6.Name = "FlowLayoutPanel6"
        Me.FlowLayoutPanel6.Size = New System.Drawing.Size(722, 294)
        Me.FlowLayoutPanel6.TabIndex = 9
        '
        'GroupBoxMargins
        '
        Me.GroupBoxMargins.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBoxMargins.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxMargins.Name = "GroupBoxMargins"
        Me.GroupBoxMargins.Size = New System.Drawing.Size(390, 90)
        Me.GroupBoxMargins.TabIndex = 9
        Me.GroupBoxMargins.TabStop = False
        Me.GroupBoxMargins.Text = "Margins"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.LabelTop, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxTop, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelInside, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxInside, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelOutside, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxOutside, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LableBottom, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxBottom, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(384, 71)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'LabelTop
        '
        Me.LabelTop.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelTop.AutoSize = True
        Me.LabelTop.Location = New System.Drawing.Point(24, 11)
        Me.LabelTop.Margin = New System.Windows.Forms.Padding(10, 0, 3, 0)
        Me.LabelTop.Name = "LabelTop"
        Me.LabelTop.Size = New System.Drawing.Size(29, 13)
        Me.LabelTop.TabIndex = 0
        Me.LabelTop.Text = "Top:"
        '
        'TextBoxTop
        '
        Me.TextBoxTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTop.Location = New System.Drawing.Point(59, 7)
        Me.TextBoxTop.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.TextBoxTop.Name = "TextBoxTop"
        Me.TextBoxTop.Size = New System.Drawing.Size(101, 20)
        Me.TextBoxTop.TabIndex = 7
        '
        'LabelInside
        '
        Me.LabelInside.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelInside.AutoSize = True
        Me.LabelInside.Location = New System.Drawing.Point(208, 11)
        Me.LabelInside.Margin = New System.Windows.Forms.Padding(10, 0, 3, 0)
        Me.LabelInside.Name = "LabelInside"
        Me.LabelInside.Size = New System.Drawing.Size(38, 13)
        Me.LabelInside.TabIndex = 1
        Me.LabelInside.Text = "Inside:"
        '
        'TextBoxInside
        '
        Me.TextBoxInside.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxInside.Location = New System.Drawing.Point(252, 7)
        Me.TextBoxInside.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.TextBoxInside.Name = "TextBoxInside"
        Me.TextBoxInside.Size = New System.Drawing.Size(102, 20)
        Me.TextBoxInside.TabIndex = 6
        '
        'LabelOutside
        '
        Me.LabelOutside.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelOutside.AutoSize = True
        Me.LabelOutside.Location = New System.Drawing.Point(200, 46)
        Me.LabelOutside.Margin = New System.Windows.Forms.Padding(10, 0, 3, 0)
        Me.LabelOutside.Name = "LabelOutside"
        Me.LabelOutside.Size = New System.Drawing.Size(46, 13)
        Me.LabelOutside.TabIndex = 5
        Me.LabelOutside.Text = "Outside:"
        '
        'TextBoxOutside
        '
        Me.TextBoxOutside.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxOutside.Location = New System.Drawing.Point(252, 43)
        Me.TextBoxOutside.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.TextBoxOutside.Name = "TextBoxOutside"
        Me.TextBoxOutside.Size = New System.Drawing.Size(102, 20)
        Me.TextBoxOutside.TabIndex = 3
        '
        'LableBottom
        '
        Me.LableBottom.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LableBottom.AutoSize = True
        Me.LableBottom.Location = New System.Drawing.Point(10, 46)
        Me.LableBottom.Margin = New System.Windows.Forms.Padding(10, 0, 3, 0)
        Me.LableBottom.Name = "LableBottom"
        Me.LableBottom.Size = New System.Drawing.Size(43, 13)
        Me.LableBottom.TabIndex = 4
        Me.LableBottom.Text = "Bottom:"
        '
        'TextBoxBottom
        '
        Me.TextBoxBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxBottom.Location = New System.Drawing.Point(59, 43)
        Me.TextBoxBottom.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.TextBoxBottom.Name = "TextBoxBottom"
        Me.TextBoxBottom.Size = New System.Drawing.Size(101, 20)
        Me.TextBoxBottom.TabIndex = 2
        '
        'GroupBoxLayout
        '
        Me.GroupBoxLayout.Controls.Add(Me.TableLayoutPanel8)
        Me.GroupBoxLayout.Location = New System.Drawing.Point(3, 99)
        Me.GroupBoxLayout.Name = "GroupBoxLayout"
        Me.GroupBoxLayout.Size = New System.Drawing.Size(593, 130)
        Me.GroupBoxLayout.TabIndex = 10
        Me.GroupBoxLayout.TabStop = False
        Me.GroupBoxLayout.Text = "Layout"
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.ColumnCount = 3
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel8.Controls.Add(Me.TableLayoutPanel9, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.TableLayoutPanel12, 1, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.TableLayoutPanel13, 2, 0)
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 1
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 111.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(587, 111)
        Me.TableLayoutPanel8.TabIndex = 2
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.ColumnCount = 1
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel9.Controls.Add(Me.TableLayoutPanel10, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.TableLayoutPanel11, 0, 1)
        Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 2
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(189, 105)
        Me.TableLayoutPanel9.TabIndex = 0
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.ColumnCount = 2
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel10.Controls.Add(Me.LabelColumns, 0, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.ComboBoxColumns, 1, 0)
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.RowCount = 1
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel10.Size = New System.Drawing.Size(183, 46)
        Me.TableLayoutPanel10.TabIndex = 0
        '
        'LabelColumns
        '
        Me.LabelColumns.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelColumns.AutoSize = True
        Me.LabelColumns.Location = New System.Drawing.Point(10, 16)
        Me.LabelColumns.Margin = New System.Windows.Forms.Padding(10, 0, 3, 0)
        Me.LabelColumns.Name = "LabelColumns"
        Me.LabelColumns.Size = New System.Drawing.Size(50, 13)
        Me.LabelColumns.TabIndex = 1
        Me.LabelColumns.Text = "Columns:"
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.ColumnCount = 2
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.Controls.Add(Me.LabelRuleAbove, 1, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.CheckBoxRuleAbove, 0, 0)
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(3, 55)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 1
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(183, 47)
        Me.TableLayoutPanel11.TabIndex = 1
        '
        'LabelRuleAbove
        '
        Me.LabelRuleAbove.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelRuleAbove.AutoSize = True
        Me.LabelRuleAbove.Location = New System.Drawing.Point(23, 17)
        Me.LabelRuleAbove.Name = "LabelRuleAbove"
        Me.LabelRuleAbove.Size = New System.Drawing.Size(63, 13)
        Me.LabelRuleAbove.TabIndex = 10
        Me.LabelRuleAbove.Text = "Rule Above"
        '
        'CheckBoxRuleAbove
        '
        Me.CheckBoxRuleAbove.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CheckBoxRuleAbove.AutoSize = True
        Me.CheckBoxRuleAbove.Location = New System.Drawing.Point(3, 16)
        Me.CheckBoxRuleAbove.Name = "CheckBoxRuleAbove"
        Me.CheckBoxRuleAbove.Size = New System.Drawing.Size(14, 14)
        Me.CheckBoxRuleAbove.TabIndex = 9
        Me.CheckBoxRuleAbove.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel12
        '
        Me.TableLayoutPanel12.ColumnCount = 2
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel12.Controls.Add(Me.LabelWeight, 0, 1)
        Me.TableLayoutPanel12.Controls.Add(Me.TextBoxGutter, 1, 0)
        Me.TableLayoutPanel12.Controls.Add(Me.TextBoxWeight, 1, 1)
        Me.TableLayoutPanel12.Controls.Add(Me.LabelGutter, 0, 0)
        Me.TableLayoutPanel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel12.Location = New System.Drawing.Point(198, 3)
        Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
        Me.TableLayoutPanel12.RowCount = 2
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel12.Size = New System.Drawing.Size(189, 105)
        Me.TableLayoutPanel12.TabIndex = 1
        '
        'LabelWeight
        '
        Me.LabelWeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelWeight.AutoSize = True
        Me.LabelWeight.Location = New System.Drawing.Point(10, 72)
        Me.LabelWeight.Margin = New System.Windows.Forms.Padding(10, 0, 3, 0)
        Me.LabelWeight.Name = "LabelWeight"
        Me.LabelWeight.Size = New System.Drawing.Size(44, 13)
        Me.LabelWeight.TabIndex = 5
        Me.LabelWeight.Text = "Weight:"
        '
        'TextBoxGutter
        '
        Me.TextBoxGutter.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxGutter.Location = New System.Drawing.Point(60, 16)
        Me.TextBoxGutter.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.TextBoxGutter.Name = "TextBoxGutter"
        Me.TextBoxGutter.Size = New System.Drawing.Size(104, 20)
        Me.TextBoxGutter.TabIndex = 4
        '
        'TextBoxWeight
        '
        Me.TextBoxWeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxWeight.Location = New System.Drawing.Point(60, 68)
        Me.TextBoxWeight.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.TextBoxWeight.Name = "TextBoxWeight"
        Me.TextBoxWeight.Size = New System.Drawing.Size(104, 20)
        Me.TextBoxWeight.TabIndex = 11
        '
        'LabelGutter
        '
        Me.LabelGutter.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelGutter.AutoSize = True
        Me.LabelGutter.Location = New System.Drawing.Point(10, 19)
        Me.LabelGutter.Margin = New System.Windows.Forms.Padding(10, 0, 3, 0)
        Me.LabelGutter.Name = "LabelGutter"
        Me.LabelGutter.Size = New System.Drawing.Size(44, 13)
        Me.LabelGutter.TabIndex = 2
        Me.LabelGutter.Text = "Gutter:"
        '
        'TableLayoutPanel13
        '
        Me.TableLayoutPanel13.ColumnCount = 2
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel13.Controls.Add(Me.LabelBalance, 1, 0)
        Me.TableLayoutPanel13.Controls.Add(Me.CheckBoxBalance, 0, 0)
        Me.TableLayoutPanel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel13.Location = New System.Drawing.Point(393, 3)
        Me.TableLayoutPanel13.Name = "TableLayoutPanel13"
        Me.TableLayoutPanel13.RowCount = 2
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel13.Size = New System.Drawing.Size(191, 105)
        Me.TableLayoutPanel13.TabIndex = 2
        '
        'LabelBalance
        '
        Me.LabelBalance.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelBalance.AutoSize = True
        Me.LabelBalance.Location = New System.Drawing.Point(23, 19)
        Me.LabelBalance.Name = "LabelBalance"
        Me.LabelBalance.Size = New System.Drawing.Size(89, 13)
        Me.LabelBalance.TabIndex = 3
        Me.LabelBalance.Text = "Balance Columns"
        '
        'CheckBoxBalance
        '
        Me.CheckBoxBalance.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CheckBoxBalance.AutoSize = True
        Me.CheckBoxBalance.Location = New System.Drawing.Point(3, 19)
        Me.CheckBoxBalance.Name = "CheckBoxBalance"
        Me.CheckBoxBalance.Size = New System.Drawing.Size(14, 14)
        Me.CheckBoxBalance.TabIndex = 1
        Me.CheckBoxBalance.UseVisualStyleBackColor = True
        '
        'TabMarkers
        '
        Me.TabMarkers.Controls.Add(Me.GroupBoxMarkers)
        Me.TabMarkers.Location = New System.Drawing.Point(124, 4)
        Me.TabMarkers.Name = "TabMarkers"
        Me.TabMarkers.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMarkers.Size = New System.Drawing.Size(728, 300)
        Me.TabMarkers.TabIndex = 3
        Me.TabMarkers.Text = "Markers"
        Me.TabMarkers.UseVisualStyleBackColor = True
        '
        'GroupBoxMarkers
        '
        Me.GroupBoxMarkers.Controls.Add(Me.TableLayoutPanel3)
        Me.GroupBoxMarkers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxMarkers.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxMarkers.Name = "GroupBoxMarkers"
        Me.GroupBoxMarkers.Size = New System.Drawing.Size(722, 294)
        Me.GroupBoxMarkers.TabIndex = 1
        Me.GroupBoxMarkers.TabStop = False
        Me.GroupBoxMarkers.Text = "Markers"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 4
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.00001!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 77.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.FlowLayoutPanel4, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.HtmlVirtualListControlOptions, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.HtmlVirtualListControlSelected, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.FlowLayoutPanel3, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(716, 275)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'FlowLayoutPanel4
        '
        Me.FlowLayoutPanel4.Controls.Add(Me.ButtonMoveUp)
        Me.FlowLayoutPanel4.Controls.Add(Me.ButtonMoveDown)
        Me.FlowLayoutPanel4.Controls.Add(Me.ButtonGroup)
        Me.FlowLayoutPanel4.Controls.Add(Me.ButtonUngroup)
        Me.FlowLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel4.Location = New System.Drawing.Point(641, 40)
        Me.FlowLayoutPanel4.Margin = New System.Windows.Forms.Padding(3, 40, 3, 3)
        Me.FlowLayoutPanel4.Name = "FlowLayoutPanel4"
        Me.FlowLayoutPanel4.Size = New System.Drawing.Size(72, 232)
        Me.FlowLayoutPanel4.TabIndex = 4
        '
        'ButtonMoveUp
        '
        Me.ButtonMoveUp.FlatAppearance.BorderSize = 0
        Me.ButtonMoveUp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ButtonMoveUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ButtonMoveUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveUp.Image = My.Resources.Resources.ArrowUpImage
        Me.ButtonMoveUp.Location = New System.Drawing.Point(3, 3)
        Me.ButtonMoveUp.Margin = New System.Windows.Forms.Padding(3, 3, 3, 40)
        Me.ButtonMoveUp.Name = "ButtonMoveUp"
        Me.ButtonMoveUp.Size = New System.Drawing.Size(41, 23)
        Me.ButtonMoveUp.TabIndex = 2
        Me.ButtonMoveUp.TabStop = False
        Me.ButtonMoveUp.UseVisualStyleBackColor = True
        '
        'ButtonMoveDown
        '
        Me.ButtonMoveDown.FlatAppearance.BorderSize = 0
        Me.ButtonMoveDown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ButtonMoveDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ButtonMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveDown.Image = My.Resources.Resources.ArrowDownImage
        Me.ButtonMoveDown.Location = New System.Drawing.Point(3, 69)
        Me.ButtonMoveDown.Margin = New System.Windows.Forms.Padding(3, 3, 3, 40)
        Me.ButtonMoveDown.Name = "ButtonMoveDown"
        Me.ButtonMoveDown.Size = New System.Drawing.Size(41, 23)
        Me.ButtonMoveDown.TabIndex = 3
        Me.ButtonMoveDown.TabStop = False
        Me.ButtonMoveDown.UseVisualStyleBackColor = True
        '
        'ButtonGroup
        '
        Me.ButtonGroup.BackColor = System.Drawing.Color.Transparent
        Me.ButtonGroup.FlatAppearance.BorderSize = 0
        Me.ButtonGroup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ButtonGroup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ButtonGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonGroup.Image = My.Resources.Resources.ChainImage
        Me.ButtonGroup.Location = New System.Drawing.Point(3, 135)
        Me.ButtonGroup.Name = "ButtonGroup"
        Me.ButtonGroup.Size = New System.Drawing.Size(41, 23)
        Me.ButtonGroup.TabIndex = 4
        Me.ButtonGroup.TabStop = False
        Me.ButtonGroup.UseVisualStyleBackColor = False
        '
        'ButtonUngroup
        '
        Me.ButtonUngroup.FlatAppearance.BorderSize = 0
        Me.ButtonUngroup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ButtonUngroup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ButtonUngroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonUngroup.ForeColor = System.Drawing.Color.Transparent
        Me.ButtonUngroup.Image = My.Resources.Resources.BrokenChainImage
        Me.ButtonUngroup.Location = New System.Drawing.Point(3, 164)
        Me.ButtonUngroup.Name = "ButtonUngroup"
        Me.ButtonUngroup.Size = New System.Drawing.Size(41, 23)
        Me.ButtonUngroup.TabIndex = 5
        Me.ButtonUngroup.TabStop = False
        Me.ButtonUngroup.UseVisualStyleBackColor = True
        '
        'HtmlVirtualListControlOptions
        '
        Me.HtmlVirtualListControlOptions.BackColor = System.Drawing.Color.White
        Me.HtmlVirtualListControlOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HtmlVirtualListControlOptions.HeaderHtml = ""
        Me.HtmlVirtualListControlOptions.Location = New System.Drawing.Point(2, 2)
        Me.HtmlVirtualListControlOptions.Margin = New System.Windows.Forms.Padding(2)
        Me.HtmlVirtualListControlOptions.Name = "HtmlVirtualListControlOptions"
        Me.HtmlVirtualListControlOptions.Size = New System.Drawing.Size(290, 271)
        Me.HtmlVirtualListControlOptions.TabIndex = 0
        '
        'HtmlVirtualListControlSelected
        '
        Me.HtmlVirtualListControlSelected.BackColor = System.Drawing.Color.White
        Me.HtmlVirtualListControlSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HtmlVirtualListControlSelected.HeaderHtml = ""
        Me.HtmlVirtualListControlSelected.Location = New System.Drawing.Point(346, 2)
        Me.HtmlVirtualListControlSelected.Margin = New System.Windows.Forms.Padding(2)
        Me.HtmlVirtualListControlSelected.Name = "HtmlVirtualListControlSelected"
        Me.HtmlVirtualListControlSelected.Size = New System.Drawing.Size(290, 271)
        Me.HtmlVirtualListControlSelected.TabIndex = 0
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Controls.Add(Me.ButtonMoveRight)
        Me.FlowLayoutPanel3.Controls.Add(Me.ButtonMoveLeft)
        Me.FlowLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(297, 40)
        Me.FlowLayoutPanel3.Margin = New System.Windows.Forms.Padding(3, 40, 3, 3)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(44, 232)
        Me.FlowLayoutPanel3.TabIndex = 3
        '
        'ButtonMoveRight
        '
        Me.ButtonMoveRight.FlatAppearance.BorderSize = 0
        Me.ButtonMoveRight.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ButtonMoveRight.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ButtonMoveRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveRight.Image = My.Resources.Resources.ArrowRightImage
        Me.ButtonMoveRight.Location = New System.Drawing.Point(3, 3)
        Me.ButtonMoveRight.Margin = New System.Windows.Forms.Padding(3, 3, 3, 40)
        Me.ButtonMoveRight.Name = "ButtonMoveRight"
        Me.ButtonMoveRight.Size = New System.Drawing.Size(41, 23)
        Me.ButtonMoveRight.TabIndex = 2
        Me.ButtonMoveRight.TabStop = False
        Me.ButtonMoveRight.UseVisualStyleBackColor = True
        '
        'ButtonMoveLeft
        '
        Me.ButtonMoveLeft.FlatAppearance.BorderSize = 0
        Me.ButtonMoveLeft.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ButtonMoveLeft.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ButtonMoveLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMoveLeft.Image = My.Resources.Resources.ArrowLeftImage
        Me.ButtonMoveLeft.Location = New System.Drawing.Point(3, 69)
        Me.ButtonMoveLeft.Name = "ButtonMoveLeft"
        Me.ButtonMoveLeft.Size = New System.Drawing.Size(41, 23)
        Me.ButtonMoveLeft.TabIndex = 3
        Me.ButtonMoveLeft.TabStop = False
        Me.ButtonMoveLeft.UseVisualStyleBackColor = True
        '
        'TabInteraction
        '
        Me.TabInteraction.Controls.Add(Me.FlowLayoutPanel1)
        Me.TabInteraction.Location = New System.Drawing.Point(124, 4)
        Me.TabInteraction.Name = "TabInteraction"
        Me.TabInteraction.Padding = New System.Windows.Forms.Padding(3)
        Me.TabInteraction.Size = New System.Drawing.Size(728, 300)
        Me.TabInteraction.TabIndex = 4
        Me.TabInteraction.Text = "Interaction"
        Me.TabInteraction.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.GroupGlueFrames)
        Me.FlowLayoutPanel1.Controls.Add(Me.GroupGrowFrames)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(722, 294)
        Me.FlowLayoutPanel1.TabIndex = 2
        '
        'GroupGlueFrames
        '
        Me.GroupGlueFrames.Controls.Add(Me.TableLayoutPanel4)
        Me.GroupGlueFrames.Location = New System.Drawing.Point(3, 3)
        Me.GroupGlueFrames.Name = "GroupGlueFrames"
        Me.GroupGlueFrames.Size = New System.Drawing.Size(301, 212)
        Me.GroupGlueFrames.TabIndex = 0
        Me.GroupGlueFrames.TabStop = False
        Me.GroupGlueFrames.Text = "Glue Frame"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.ComboBoxGluePosition, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.LabelGlueSpace, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.TextBoxGlueSpace, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.ComboBoxGlueFrame, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.LabelGlueFrame, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.LabelGluePosition, 0, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 3
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33444!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33444!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33112!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(295, 193)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'ComboBoxGluePosition
        '
        Me.ComboBoxGluePosition.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxGluePosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGluePosition.FormattingEnabled = True
        Me.ComboBoxGluePosition.Location = New System.Drawing.Point(106, 21)
        Me.ComboBoxGluePosition.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.ComboBoxGluePosition.Name = "ComboBoxGluePosition"
        Me.ComboBoxGluePosition.Size = New System.Drawing.Size(159, 21)
        Me.ComboBoxGluePosition.TabIndex = 2
        '
        'LabelGlueSpace
        '
        Me.LabelGlueSpace.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelGlueSpace.AutoSize = True
        Me.LabelGlueSpace.Location = New System.Drawing.Point(3, 154)
        Me.LabelGlueSpace.Name = "LabelGlueSpace"
        Me.LabelGlueSpace.Size = New System.Drawing.Size(97, 13)
        Me.LabelGlueSpace.TabIndex = 2
        Me.LabelGlueSpace.Text = "Glue Space"
        '
        'TextBoxGlueSpace
        '
        Me.TextBoxGlueSpace.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxGlueSpace.Enabled = False
        Me.TextBoxGlueSpace.Location = New System.Drawing.Point(106, 150)
        Me.TextBoxGlueSpace.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.TextBoxGlueSpace.Name = "TextBoxGlueSpace"
        Me.TextBoxGlueSpace.Size = New System.Drawing.Size(159, 20)
        Me.TextBoxGlueSpace.TabIndex = 0
        '
        'ComboBoxGlueFrame
        '
        Me.ComboBoxGlueFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxGlueFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGlueFrame.Enabled = False
        Me.ComboBoxGlueFrame.FormattingEnabled = True
        Me.ComboBoxGlueFrame.Location = New System.Drawing.Point(106, 85)
        Me.ComboBoxGlueFrame.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.ComboBoxGlueFrame.Name = "ComboBoxGlueFrame"
        Me.ComboBoxGlueFrame.Size = New System.Drawing.Size(159, 21)
        Me.ComboBoxGlueFrame.TabIndex = 1
        '
        'LabelGlueFrame
        '
        Me.LabelGlueFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelGlueFrame.AutoSize = True
        Me.LabelGlueFrame.Location = New System.Drawing.Point(3, 89)
        Me.LabelGlueFrame.Name = "LabelGlueFrame"
        Me.LabelGlueFrame.Size = New System.Drawing.Size(97, 13)
        Me.LabelGlueFrame.TabIndex = 0
        Me.LabelGlueFrame.Text = "Glue Frame"
        '
        'LabelGluePosition
        '
        Me.LabelGluePosition.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelGluePosition.AutoSize = True
        Me.LabelGluePosition.Location = New System.Drawing.Point(3, 25)
        Me.LabelGluePosition.Name = "LabelGluePosition"
        Me.LabelGluePosition.Size = New System.Drawing.Size(97, 13)
        Me.LabelGluePosition.TabIndex = 2
        Me.LabelGluePosition.Text = "Position"
        '
        'GroupGrowFrames
        '
        Me.GroupGrowFrames.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupGrowFrames.Controls.Add(Me.TableLayoutPanel5)
        Me.GroupGrowFrames.Location = New System.Drawing.Point(310, 3)
        Me.GroupGrowFrames.Name = "GroupGrowFrames"
        Me.GroupGrowFrames.Size = New System.Drawing.Size(239, 212)
        Me.GroupGrowFrames.TabIndex = 1
        Me.GroupGrowFrames.TabStop = False
        Me.GroupGrowFrames.Text = "Grow Frames"
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 1
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel6, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.ListBoxGrowFrames, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.FlowLayoutPanel2, 0, 2)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 3
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(233, 193)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.TextBoxGrowSpace, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.ComboBoxGrowFrame, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.LabelGrowFrame, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.LabelGrowSpace, 0, 1)
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 2
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(227, 64)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'TextBoxGrowSpace
        '
        Me.TextBoxGrowSpace.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxGrowSpace.Location = New System.Drawing.Point(93, 38)
        Me.TextBoxGrowSpace.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.TextBoxGrowSpace.Name = "TextBoxGrowSpace"
        Me.TextBoxGrowSpace.Size = New System.Drawing.Size(104, 20)
        Me.TextBoxGrowSpace.TabIndex = 0
        '
        'ComboBoxGrowFrame
        '
        Me.ComboBoxGrowFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxGrowFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGrowFrame.FormattingEnabled = True
        Me.ComboBoxGrowFrame.Location = New System.Drawing.Point(93, 5)
        Me.ComboBoxGrowFrame.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.ComboBoxGrowFrame.Name = "ComboBoxGrowFrame"
        Me.ComboBoxGrowFrame.Size = New System.Drawing.Size(104, 21)
        Me.ComboBoxGrowFrame.TabIndex = 2
        '
        'LabelGrowFrame
        '
        Me.LabelGrowFrame.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelGrowFrame.AutoSize = True
        Me.LabelGrowFrame.Location = New System.Drawing.Point(3, 9)
        Me.LabelGrowFrame.Name = "LabelGrowFrame"
        Me.LabelGrowFrame.Size = New System.Drawing.Size(84, 13)
        Me.LabelGrowFrame.TabIndex = 0
        Me.LabelGrowFrame.Text = "Grow to Frame"
        '
        'LabelGrowSpace
        '
        Me.LabelGrowSpace.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelGrowSpace.AutoSize = True
        Me.LabelGrowSpace.Location = New System.Drawing.Point(3, 41)
        Me.LabelGrowSpace.Name = "LabelGrowSpace"
        Me.LabelGrowSpace.Size = New System.Drawing.Size(84, 13)
        Me.LabelGrowSpace.TabIndex = 1
        Me.LabelGrowSpace.Text = "Grow Space"
        '
        'ListBoxGrowFrames
        '
        Me.ListBoxGrowFrames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBoxGrowFrames.FormattingEnabled = True
        Me.ListBoxGrowFrames.Location = New System.Drawing.Point(3, 73)
        Me.ListBoxGrowFrames.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.ListBoxGrowFrames.Name = "ListBoxGrowFrames"
        Me.ListBoxGrowFrames.ScrollAlwaysVisible = True
        Me.ListBoxGrowFrames.Size = New System.Drawing.Size(200, 82)
        Me.ListBoxGrowFrames.TabIndex = 1
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.ButtonAddGrowFrame)
        Me.FlowLayoutPanel2.Controls.Add(Me.ButtonRemoveGrowFrame)
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(3, 161)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(227, 29)
        Me.FlowLayoutPanel2.TabIndex = 2
        '
        'ButtonAddGrowFrame
        '
        Me.ButtonAddGrowFrame.Location = New System.Drawing.Point(3, 3)
        Me.ButtonAddGrowFrame.Name = "ButtonAddGrowFrame"
        Me.ButtonAddGrowFrame.Size = New System.Drawing.Size(75, 23)
        Me.ButtonAddGrowFrame.TabIndex = 0
        Me.ButtonAddGrowFrame.Text = "Add"
        Me.ButtonAddGrowFrame.UseVisualStyleBackColor = True
        '
        'ButtonRemoveGrowFrame
        '
        Me.ButtonRemoveGrowFrame.Location = New System.Drawing.Point(84, 3)
        Me.ButtonRemoveGrowFrame.Name = "ButtonRemoveGrowFrame"
        Me.ButtonRemoveGrowFrame.Size = New System.Drawing.Size(75, 23)
        Me.ButtonRemoveGrowFrame.TabIndex = 1
        Me.ButtonRemoveGrowFrame.Text = "Remove"
        Me.ButtonRemoveGrowFrame.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 1
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.TabControl1, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.FlowLayoutPanel5, 0, 2)
        Me.TableLayoutPanel7.Controls.Add(Me.FlowLayoutPanel7, 0, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(10, 10)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 3
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(862, 384)
        Me.TableLayoutPanel7.TabIndex = 1
        '
        'FlowLayoutPanel5
        '
        Me.FlowLayoutPanel5.Controls.Add(Me.ButtonCancel)
        Me.FlowLayoutPanel5.Controls.Add(Me.ButtonSave)
        Me.FlowLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel5.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel5.Location = New System.Drawing.Point(3, 352)
        Me.FlowLayoutPanel5.Name = "FlowLayoutPanel5"
        Me.FlowLayoutPanel5.Size = New System.Drawing.Size(856, 29)
        Me.FlowLayoutPanel5.TabIndex = 1
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(778, 3)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 999
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.Location = New System.Drawing.Point(697, 3)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSave.TabIndex = 998
        Me.ButtonSave.Text = "OK"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel7
        '
        Me.FlowLayoutPanel7.Controls.Add(Me.LabelActiveFrame)
        Me.FlowLayoutPanel7.Controls.Add(Me.ComboBoxActiveFrame)
        Me.FlowLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel7.Location = New System.Drawing.Point(3, 3)
        Me.FlowLayoutPanel7.Name = "FlowLayoutPanel7"
        Me.FlowLayoutPanel7.Size = New System.Drawing.Size(856, 29)
        Me.FlowLayoutPanel7.TabIndex = 2
        '
        'LabelActiveFrame
        '
        Me.LabelActiveFrame.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelActiveFrame.AutoSize = True
        Me.LabelActiveFrame.Location = New System.Drawing.Point(3, 7)
        Me.LabelActiveFrame.Margin = New System.Windows.Forms.Padding(3, 0, 10, 0)
        Me.LabelActiveFrame.Name = "LabelActiveFrame"
        Me.LabelActiveFrame.Size = New System.Drawing.Size(72, 13)
        Me.LabelActiveFrame.TabIndex = 1
        Me.LabelActiveFrame.Text = "Active Frame:"
        '
        'ComboBoxActiveFrame
        '
        Me.ComboBoxActiveFrame.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxActiveFrame.FormattingEnabled = True
        Me.ComboBoxActiveFrame.Location = New System.Drawing.Point(88, 3)
        Me.ComboBoxActiveFrame.Name = "ComboBoxActiveFrame"
        Me.ComboBoxActiveFrame.Size = New System.Drawing.Size(121, 21)
        Me.ComboBoxActiveFrame.TabIndex = 0
        '
        'ErrorProviderValidation
        '
        Me.ErrorProviderValidation.ContainerControl = Me
        '
        'ComboBoxColumns
        '
        Me.ComboBoxColumns.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ComboBoxColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxColumns.FormattingEnabled = True
        Me.ComboBoxColumns.Items.AddRange(New Object() {"1", "2"})
        Me.ComboBoxColumns.Location = New System.Drawing.Point(66, 12)
        Me.ComboBoxColumns.Name = "ComboBoxColumns"
        Me.ComboBoxColumns.Size = New System.Drawing.Size(90, 21)
        Me.ComboBoxColumns.TabIndex = 4
        '
        'FrmFrameDefinitions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(882, 404)
        Me.Controls.Add(Me.TableLayoutPanel7)
        Me.MinimumSize = New System.Drawing.Size(850, 440)
        Me.Name = "FrmFrameDefinitions"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Frame Definitions"
        Me.TopMost = True
        Me.TabControl1.ResumeLayout(False)
        Me.TabMeasurements.ResumeLayout(False)
        Me.TabMeasurements.PerformLayout()
        Me.FlowLayoutPanel6.ResumeLayout(False)
        Me.GroupBoxMargins.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBoxLayout.ResumeLayout(False)
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel10.ResumeLayout(False)
        Me.TableLayoutPanel10.PerformLayout()
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.TableLayoutPanel12.ResumeLayout(False)
        Me.TableLayoutPanel12.PerformLayout()
        Me.TableLayoutPanel13.ResumeLayout(False)
        Me.TableLayoutPanel13.PerformLayout()
        Me.TabMarkers.ResumeLayout(False)
        Me.GroupBoxMarkers.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.FlowLayoutPanel4.ResumeLayout(False)
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.TabInteraction.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.GroupGlueFrames.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.GroupGrowFrames.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.FlowLayoutPanel5.ResumeLayout(False)
        Me.FlowLayoutPanel7.ResumeLayout(False)
        Me.FlowLayoutPanel7.PerformLayout()
        CType(Me.ErrorProviderValidation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabMeasurements As TabPage
    Friend WithEvents LabelTop As Label
    Friend WithEvents LabelInside As Label
    Friend WithEvents TextBoxBottom As TextBox
    Friend WithEvents TextBoxOutside As TextBox
    Friend WithEvents LableBottom As Label
    Friend WithEvents LabelOutside As Label
    Friend WithEvents TextBoxInside As TextBox
    Friend WithEvents TextBoxTop As TextBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TabMarkers As TabPage
    Friend WithEvents TabInteraction As TabPage
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents ComboBoxGlueFrame As ComboBox
    Friend WithEvents TextBoxGlueSpace As TextBox
    Friend WithEvents GroupGrowFrames As GroupBox
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents TextBoxGrowSpace As TextBox
    Friend WithEvents LabelGrowFrame As Label
    Friend WithEvents LabelGrowSpace As Label
    Friend WithEvents ComboBoxGrowFrame As ComboBox
    Friend WithEvents ListBoxGrowFrames As ListBox
    Friend WithEvents FlowLayoutPanel2 As FlowLayoutPanel
    Friend WithEvents ButtonAddGrowFrame As Button
    Friend WithEvents ButtonRemoveGrowFrame As Button
    Friend WithEvents TableLayoutPanel7 As TableLayoutPanel
    Friend WithEvents FlowLayoutPanel5 As FlowLayoutPanel
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonSave As Button
    Friend WithEvents ErrorProviderValidation As ErrorProvider
    Friend WithEvents ComboBoxGluePosition As ComboBox
    Friend WithEvents LabelGluePosition As Label
    Friend WithEvents LabelGlueSpace As Label
    Friend WithEvents LabelGlueFrame As Label
    Friend WithEvents GroupGlueFrames As GroupBox
    Friend WithEvents LabelRuleAbove As Label
    Friend WithEvents CheckBoxRuleAbove As CheckBox
    Friend WithEvents FlowLayoutPanel6 As FlowLayoutPanel
    Friend WithEvents GroupBoxMargins As GroupBox
    Friend WithEvents GroupBoxLayout As GroupBox
    Friend WithEvents TableLayoutPanel8 As TableLayoutPanel
    Friend WithEvents TextBoxGutter As TextBox
    Friend WithEvents LabelBalance As Label
    Friend WithEvents LabelColumns As Label
    Friend WithEvents LabelGutter As Label
    Friend WithEvents CheckBoxBalance As CheckBox
    Friend WithEvents TableLayoutPanel9 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel10 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel11 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel12 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel13 As TableLayoutPanel
    Friend WithEvents GroupBoxMarkers As GroupBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents FlowLayoutPanel4 As FlowLayoutPanel
    Friend WithEvents ButtonMoveUp As Button
    Friend WithEvents ButtonMoveDown As Button
    Friend WithEvents ButtonGroup As Button
    Friend WithEvents ButtonUngroup As Button
    Friend WithEvents HtmlVirtualListControlOptions As Paratext.Base.HtmlVirtualListControl
    Friend WithEvents HtmlVirtualListControlSelected As Paratext.Base.HtmlVirtualListControl
    Friend WithEvents FlowLayoutPanel3 As FlowLayoutPanel
    Friend WithEvents ButtonMoveRight As Button
    Friend WithEvents ButtonMoveLeft As Button
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel7 As FlowLayoutPanel
    Friend WithEvents LabelActiveFrame As Label
    Friend WithEvents ComboBoxActiveFrame As ComboBox
    Friend WithEvents LabelWeight As Label
    Friend WithEvents TextBoxWeight As TextBox
    Friend WithEvents ComboBoxColumns As ComboBox
End Class
End Namespace
