Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmJobSettings
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTipSlider As System.Windows.Forms.ToolTip
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents chkAllowIC As System.Windows.Forms.CheckBox
    Public WithEvents chkAllowIW As System.Windows.Forms.CheckBox
    Public WithEvents txtMaxIC As System.Windows.Forms.TextBox
    Public WithEvents txtMinIC As System.Windows.Forms.TextBox
    Public WithEvents lblMinIC As System.Windows.Forms.Label
    Public WithEvents lblMaxIC As System.Windows.Forms.Label
    Public WithEvents fraInterChar As System.Windows.Forms.GroupBox
    Public WithEvents txtMaxIW As System.Windows.Forms.TextBox
    Public WithEvents txtMinIW As System.Windows.Forms.TextBox
    Public WithEvents lblMaxIW As System.Windows.Forms.Label
    Public WithEvents lblMinIW As System.Windows.Forms.Label
    Public WithEvents fraInterWord As System.Windows.Forms.GroupBox
    Public WithEvents chkAutoImportFigs As System.Windows.Forms.CheckBox
    Public WithEvents LabelCourse As System.Windows.Forms.Label
    Public WithEvents LabelFine As System.Windows.Forms.Label
    Public WithEvents fraTextAdjustAmount As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmJobSettings))
        Me.ToolTipSlider = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtMaxIC = New System.Windows.Forms.TextBox()
        Me.txtMinIC = New System.Windows.Forms.TextBox()
        Me.txtMaxIW = New System.Windows.Forms.TextBox()
        Me.txtMinIW = New System.Windows.Forms.TextBox()
        Me.txtMaxGS = New System.Windows.Forms.TextBox()
        Me.txtMinGS = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.chkAllowIC = New System.Windows.Forms.CheckBox()
        Me.chkAllowIW = New System.Windows.Forms.CheckBox()
        Me.fraInterChar = New System.Windows.Forms.GroupBox()
        Me.lblMinIC = New System.Windows.Forms.Label()
        Me.lblMaxIC = New System.Windows.Forms.Label()
        Me.fraInterWord = New System.Windows.Forms.GroupBox()
        Me.lblMaxIW = New System.Windows.Forms.Label()
        Me.lblMinIW = New System.Windows.Forms.Label()
        Me.chkAutoImportFigs = New System.Windows.Forms.CheckBox()
        Me.fraTextAdjustAmount = New System.Windows.Forms.GroupBox()
        Me.LabelCourse = New System.Windows.Forms.Label()
        Me.TextTrackBarSlider = New System.Windows.Forms.TrackBar()
        Me.LabelFine = New System.Windows.Forms.Label()
        Me.chkAllowGS = New System.Windows.Forms.CheckBox()
        Me.fraGlyphScaling = New System.Windows.Forms.GroupBox()
        Me.lblMinGS = New System.Windows.Forms.Label()
        Me.lblMaxGS = New System.Windows.Forms.Label()
        Me.LabelOptionalFigFolder = New System.Windows.Forms.Label()
        Me.TextBoxOptionalFigFolder = New System.Windows.Forms.TextBox()
        Me.GroupBoxFigures = New System.Windows.Forms.GroupBox()
        Me.chkExcludeCaptions = New System.Windows.Forms.CheckBox()
        Me.ButtonBrowse = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.helpBoxControl1 = New HelpSystem.HelpBoxControl()
        Me.fraInterChar.SuspendLayout()
        Me.fraInterWord.SuspendLayout()
        Me.fraTextAdjustAmount.SuspendLayout()
        CType(Me.TextTrackBarSlider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraGlyphScaling.SuspendLayout()
        Me.GroupBoxFigures.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTipSlider
        '
        Me.ToolTipSlider.AutomaticDelay = 0
        Me.ToolTipSlider.AutoPopDelay = 0
        Me.ToolTipSlider.InitialDelay = 0
        Me.ToolTipSlider.ReshowDelay = 100
        Me.ToolTipSlider.ShowAlways = True
        '
        'txtMaxIC
        '
        Me.txtMaxIC.AcceptsReturn = True
        Me.txtMaxIC.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxIC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxIC.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxIC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxIC.Location = New System.Drawing.Point(22, 85)
        Me.txtMaxIC.MaxLength = 0
        Me.txtMaxIC.Name = "txtMaxIC"
        Me.txtMaxIC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxIC.Size = New System.Drawing.Size(141, 23)
        Me.txtMaxIC.TabIndex = 12
        Me.ToolTipSlider.SetToolTip(Me.txtMaxIC, "The maximum amount that PA can expand the space between letters to make notes fit" &
        " on the page, specified as a percentage of an em space (eg. +5)")
        '
        'txtMinIC
        '
        Me.txtMinIC.AcceptsReturn = True
        Me.txtMinIC.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinIC.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinIC.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinIC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinIC.Location = New System.Drawing.Point(22, 43)
        Me.txtMinIC.MaxLength = 0
        Me.txtMinIC.Name = "txtMinIC"
        Me.txtMinIC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinIC.Size = New System.Drawing.Size(141, 23)
        Me.txtMinIC.TabIndex = 11
        Me.ToolTipSlider.SetToolTip(Me.txtMinIC, "The minimum amount that PA can reduce the space between letters to make notes fit" &
        " on the page, specified as a percentage of an em space (eg. -5)")
        '
        'txtMaxIW
        '
        Me.txtMaxIW.AcceptsReturn = True
        Me.txtMaxIW.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxIW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxIW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxIW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxIW.Location = New System.Drawing.Point(22, 85)
        Me.txtMaxIW.MaxLength = 0
        Me.txtMaxIW.Name = "txtMaxIW"
        Me.txtMaxIW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxIW.Size = New System.Drawing.Size(151, 23)
        Me.txtMaxIW.TabIndex = 6
        Me.ToolTipSlider.SetToolTip(Me.txtMaxIW, "The maximum amount that PA can expand the space between words to make notes fit o" &
        "n the page, specified as a percentage of a space (eg. 125)")
        '
        'txtMinIW
        '
        Me.txtMinIW.AcceptsReturn = True
        Me.txtMinIW.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinIW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinIW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinIW.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinIW.Location = New System.Drawing.Point(22, 43)
        Me.txtMinIW.MaxLength = 0
        Me.txtMinIW.Name = "txtMinIW"
        Me.txtMinIW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinIW.Size = New System.Drawing.Size(151, 23)
        Me.txtMinIW.TabIndex = 5
        Me.ToolTipSlider.SetToolTip(Me.txtMinIW, "The minimum amount that PA can reduce the space between words to make notes fit on" &
        " the page, specified as a percentage of a space (eg. 75)")
        '
        'txtMaxGS
        '
        Me.txtMaxGS.AcceptsReturn = True
        Me.txtMaxGS.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxGS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMaxGS.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxGS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMaxGS.Location = New System.Drawing.Point(22, 85)
        Me.txtMaxGS.MaxLength = 0
        Me.txtMaxGS.Name = "txtMaxGS"
        Me.txtMaxGS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMaxGS.Size = New System.Drawing.Size(141, 23)
        Me.txtMaxGS.TabIndex = 12
        Me.ToolTipSlider.SetToolTip(Me.txtMaxGS, "The maximum amount that PA can expand the width of the letters to make notes fit o" &
        "n the page, specified as a percentage (eg.103)")
        '
        'txtMinGS
        '
        Me.txtMinGS.AcceptsReturn = True
        Me.txtMinGS.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinGS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMinGS.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinGS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMinGS.Location = New System.Drawing.Point(22, 43)
        Me.txtMinGS.MaxLength = 0
        Me.txtMinGS.Name = "txtMinGS"
        Me.txtMinGS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMinGS.Size = New System.Drawing.Size(141, 23)
        Me.txtMinGS.TabIndex = 11
        Me.ToolTipSlider.SetToolTip(Me.txtMinGS, "The minimum amount that PA can reduce the width of the letters to make notes fit o" &
        "n the page, specified as a percentage (eg. 97)")
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(511, 342)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(122, 23)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'chkAllowIC
        '
        Me.chkAllowIC.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllowIC.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllowIC.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowIC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllowIC.Location = New System.Drawing.Point(236, 8)
        Me.chkAllowIC.Name = "chkAllowIC"
        Me.chkAllowIC.Size = New System.Drawing.Size(162, 38)
        Me.chkAllowIC.TabIndex = 9
        Me.chkAllowIC.Text = "Allow Inter-Char Adjustments"
        Me.chkAllowIC.UseVisualStyleBackColor = False
        '
        'chkAllowIW
        '
        Me.chkAllowIW.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllowIW.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllowIW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowIW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllowIW.Location = New System.Drawing.Point(16, 8)
        Me.chkAllowIW.Name = "chkAllowIW"
        Me.chkAllowIW.Size = New System.Drawing.Size(162, 38)
        Me.chkAllowIW.TabIndex = 3
        Me.chkAllowIW.Text = "Allow Inter-Word Adjustments"
        Me.chkAllowIW.UseVisualStyleBackColor = False
        '
        'fraInterChar
        '
        Me.fraInterChar.BackColor = System.Drawing.SystemColors.Control
        Me.fraInterChar.Controls.Add(Me.txtMaxIC)
        Me.fraInterChar.Controls.Add(Me.txtMinIC)
        Me.fraInterChar.Controls.Add(Me.lblMinIC)
        Me.fraInterChar.Controls.Add(Me.lblMaxIC)
        Me.fraInterChar.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraInterChar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraInterChar.Location = New System.Drawing.Point(231, 19)
        Me.fraInterChar.Name = "fraInterChar"
        Me.fraInterChar.Size = New System.Drawing.Size(193, 121)
        Me.fraInterChar.TabIndex = 10
        Me.fraInterChar.TabStop = False
        '
        'lblMinIC
        '
        Me.lblMinIC.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinIC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinIC.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinIC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinIC.Location = New System.Drawing.Point(22, 27)
        Me.lblMinIC.Name = "lblMinIC"
        Me.lblMinIC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinIC.Size = New System.Drawing.Size(93, 17)
        Me.lblMinIC.TabIndex = 14
        Me.lblMinIC.Text = "Minimum %"
        '
        'lblMaxIC
        '
        Me.lblMaxIC.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxIC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxIC.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxIC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxIC.Location = New System.Drawing.Point(22, 69)
        Me.lblMaxIC.Name = "lblMaxIC"
        Me.lblMaxIC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxIC.Size = New System.Drawing.Size(93, 17)
        Me.lblMaxIC.TabIndex = 13
        Me.lblMaxIC.Text = "Maximum %"
        '
        'fraInterWord
        '
        Me.fraInterWord.BackColor = System.Drawing.SystemColors.Control
        Me.fraInterWord.Controls.Add(Me.txtMaxIW)
        Me.fraInterWord.Controls.Add(Me.txtMinIW)
        Me.fraInterWord.Controls.Add(Me.lblMaxIW)
        Me.fraInterWord.Controls.Add(Me.lblMinIW)
        Me.fraInterWord.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraInterWord.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraInterWord.Location = New System.Drawing.Point(9, 19)
        Me.fraInterWord.Name = "fraInterWord"
        Me.fraInterWord.Size = New System.Drawing.Size(193, 121)
        Me.fraInterWord.TabIndex = 4
        Me.fraInterWord.TabStop = False
        '
        'lblMaxIW
        '
        Me.lblMaxIW.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxIW.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxIW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxIW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxIW.Location = New System.Drawing.Point(22, 69)
        Me.lblMaxIW.Name = "lblMaxIW"
        Me.lblMaxIW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxIW.Size = New System.Drawing.Size(93, 17)
        Me.lblMaxIW.TabIndex = 8
        Me.lblMaxIW.Text = "Maximum %"
        '
        'lblMinIW
        '
        Me.lblMinIW.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinIW.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinIW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinIW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinIW.Location = New System.Drawing.Point(22, 27)
        Me.lblMinIW.Name = "lblMinIW"
        Me.lblMinIW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinIW.Size = New System.Drawing.Size(93, 17)
        Me.lblMinIW.TabIndex = 7
        Me.lblMinIW.Text = "Minimum %"
        '
        'chkAutoImportFigs
        '
        Me.chkAutoImportFigs.AutoSize = True
        Me.chkAutoImportFigs.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoImportFigs.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutoImportFigs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoImportFigs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoImportFigs.Location = New System.Drawing.Point(7, -1)
        Me.chkAutoImportFigs.Name = "chkAutoImportFigs"
        Me.chkAutoImportFigs.Size = New System.Drawing.Size(231, 20)
        Me.chkAutoImportFigs.TabIndex = 2
        Me.chkAutoImportFigs.Text = "Automatically import illustrations"
        Me.chkAutoImportFigs.UseVisualStyleBackColor = False
        '
        'fraTextAdjustAmount
        '
        Me.fraTextAdjustAmount.BackColor = System.Drawing.SystemColors.Control
        Me.fraTextAdjustAmount.Controls.Add(Me.LabelCourse)
        Me.fraTextAdjustAmount.Controls.Add(Me.TextTrackBarSlider)
        Me.fraTextAdjustAmount.Controls.Add(Me.LabelFine)
        Me.fraTextAdjustAmount.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTextAdjustAmount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTextAdjustAmount.Location = New System.Drawing.Point(9, 160)
        Me.fraTextAdjustAmount.Name = "fraTextAdjustAmount"
        Me.fraTextAdjustAmount.Size = New System.Drawing.Size(637, 64)
        Me.fraTextAdjustAmount.TabIndex = 0
        Me.fraTextAdjustAmount.TabStop = False
        Me.fraTextAdjustAmount.Text = "Text Adjustment Increment"
        '
        'LabelCourse
        '
        Me.LabelCourse.BackColor = System.Drawing.SystemColors.Control
        Me.LabelCourse.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelCourse.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCourse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelCourse.Location = New System.Drawing.Point(562, 16)
        Me.LabelCourse.Name = "LabelCourse"
        Me.LabelCourse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelCourse.Size = New System.Drawing.Size(53, 15)
        Me.LabelCourse.TabIndex = 17
        Me.LabelCourse.Text = "Coarse"
        '
        'TextTrackBarSlider
        '
        Me.TextTrackBarSlider.AutoSize = False
        Me.TextTrackBarSlider.Location = New System.Drawing.Point(57, 19)
        Me.TextTrackBarSlider.Maximum = 50
        Me.TextTrackBarSlider.Minimum = 5
        Me.TextTrackBarSlider.Name = "TextTrackBarSlider"
        Me.TextTrackBarSlider.Size = New System.Drawing.Size(498, 39)
        Me.TextTrackBarSlider.TabIndex = 16
        Me.TextTrackBarSlider.TickFrequency = 5
        Me.TextTrackBarSlider.Value = 5
        '
        'LabelFine
        '
        Me.LabelFine.BackColor = System.Drawing.SystemColors.Control
        Me.LabelFine.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelFine.Font = New System.Drawing.Font("Tahoma", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelFine.Location = New System.Drawing.Point(13, 19)
        Me.LabelFine.Name = "LabelFine"
        Me.LabelFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelFine.Size = New System.Drawing.Size(38, 15)
        Me.LabelFine.TabIndex = 16
        Me.LabelFine.Text = "Fine"
        Me.LabelFine.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkAllowGS
        '
        Me.chkAllowGS.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllowGS.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllowGS.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowGS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllowGS.Location = New System.Drawing.Point(458, 8)
        Me.chkAllowGS.Name = "chkAllowGS"
        Me.chkAllowGS.Size = New System.Drawing.Size(162, 38)
        Me.chkAllowGS.TabIndex = 16
        Me.chkAllowGS.Text = "Allow Glyph Scaling"
        Me.chkAllowGS.UseVisualStyleBackColor = False
        '
        'fraGlyphScaling
        '
        Me.fraGlyphScaling.BackColor = System.Drawing.SystemColors.Control
        Me.fraGlyphScaling.Controls.Add(Me.txtMaxGS)
        Me.fraGlyphScaling.Controls.Add(Me.txtMinGS)
        Me.fraGlyphScaling.Controls.Add(Me.lblMinGS)
        Me.fraGlyphScaling.Controls.Add(Me.lblMaxGS)
        Me.fraGlyphScaling.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraGlyphScaling.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraGlyphScaling.Location = New System.Drawing.Point(452, 19)
        Me.fraGlyphScaling.Name = "fraGlyphScaling"
        Me.fraGlyphScaling.Size = New System.Drawing.Size(193, 121)
        Me.fraGlyphScaling.TabIndex = 17
        Me.fraGlyphScaling.TabStop = False
        '
        'lblMinGS
        '
        Me.lblMinGS.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinGS.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinGS.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinGS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinGS.Location = New System.Drawing.Point(22, 27)
        Me.lblMinGS.Name = "lblMinGS"
        Me.lblMinGS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinGS.Size = New System.Drawing.Size(93, 17)
        Me.lblMinGS.TabIndex = 14
        Me.lblMinGS.Text = "Minimum %"
        '
        'lblMaxGS
        '
        Me.lblMaxGS.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxGS.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxGS.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxGS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxGS.Location = New System.Drawing.Point(22, 69)
        Me.lblMaxGS.Name = "lblMaxGS"
        Me.lblMaxGS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxGS.Size = New System.Drawing.Size(93, 17)
        Me.lblMaxGS.TabIndex = 13
        Me.lblMaxGS.Text = "Maximum %"
        '
        'LabelOptionalFigFolder
        '
        Me.LabelOptionalFigFolder.AutoSize = True
        Me.LabelOptionalFigFolder.Location = New System.Drawing.Point(19, 53)
        Me.LabelOptionalFigFolder.Name = "LabelOptionalFigFolder"
        Me.LabelOptionalFigFolder.Size = New System.Drawing.Size(156, 17)
        Me.LabelOptionalFigFolder.TabIndex = 18
        Me.LabelOptionalFigFolder.Text = "Optional Figures Folder"
        '
        'TextBoxOptionalFigFolder
        '
        Me.TextBoxOptionalFigFolder.Location = New System.Drawing.Point(181, 50)
        Me.TextBoxOptionalFigFolder.Name = "TextBoxOptionalFigFolder"
        Me.TextBoxOptionalFigFolder.ReadOnly = True
        Me.TextBoxOptionalFigFolder.Size = New System.Drawing.Size(315, 22)
        Me.TextBoxOptionalFigFolder.TabIndex = 19
        '
        'GroupBoxFigures
        '
        Me.GroupBoxFigures.Controls.Add(Me.chkExcludeCaptions)
        Me.GroupBoxFigures.Controls.Add(Me.chkAutoImportFigs)
        Me.GroupBoxFigures.Controls.Add(Me.ButtonBrowse)
        Me.GroupBoxFigures.Controls.Add(Me.TextBoxOptionalFigFolder)
        Me.GroupBoxFigures.Controls.Add(Me.LabelOptionalFigFolder)
        Me.GroupBoxFigures.Location = New System.Drawing.Point(9, 243)
        Me.GroupBoxFigures.Name = "GroupBoxFigures"
        Me.GroupBoxFigures.Size = New System.Drawing.Size(637, 88)
        Me.GroupBoxFigures.TabIndex = 21
        Me.GroupBoxFigures.TabStop = False
        '
        'chkExcludeCaptions
        '
        Me.chkExcludeCaptions.AutoSize = True
        Me.chkExcludeCaptions.BackColor = System.Drawing.SystemColors.Control
        Me.chkExcludeCaptions.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkExcludeCaptions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExcludeCaptions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkExcludeCaptions.Location = New System.Drawing.Point(21, 23)
        Me.chkExcludeCaptions.Name = "chkExcludeCaptions"
        Me.chkExcludeCaptions.Size = New System.Drawing.Size(118, 20)
        Me.chkExcludeCaptions.TabIndex = 21
        Me.chkExcludeCaptions.Text = "Hide Captions"
        Me.chkExcludeCaptions.UseVisualStyleBackColor = False
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonBrowse.Location = New System.Drawing.Point(503, 49)
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.Size = New System.Drawing.Size(122, 23)
        Me.ButtonBrowse.TabIndex = 20
        Me.ButtonBrowse.Text = "Browse"
        Me.ButtonBrowse.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(383, 342)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(122, 23)
        Me.cmdOK.TabIndex = 22
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'helpBoxControl1
        '
        Me.helpBoxControl1.AllowResizeGuidedForm = False
        Me.helpBoxControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.helpBoxControl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.helpBoxControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.helpBoxControl1.HelpText = resources.GetString("helpBoxControl1.HelpText")
        Me.helpBoxControl1.Location = New System.Drawing.Point(16, 381)
        Me.helpBoxControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.helpBoxControl1.Name = "helpBoxControl1"
        Me.helpBoxControl1.Size = New System.Drawing.Size(636, 179)
        Me.helpBoxControl1.TabIndex = 25
        '
        'FrmJobSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(655, 571)
        Me.Controls.Add(Me.helpBoxControl1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBoxFigures)
        Me.Controls.Add(Me.chkAllowGS)
        Me.Controls.Add(Me.fraGlyphScaling)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.chkAllowIC)
        Me.Controls.Add(Me.chkAllowIW)
        Me.Controls.Add(Me.fraInterChar)
        Me.Controls.Add(Me.fraInterWord)
        Me.Controls.Add(Me.fraTextAdjustAmount)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(153, 214)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmJobSettings"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publishing Assistant Job Settings / Adjust Overrides"
        Me.TopMost = True
        Me.fraInterChar.ResumeLayout(False)
        Me.fraInterChar.PerformLayout()
        Me.fraInterWord.ResumeLayout(False)
        Me.fraInterWord.PerformLayout()
        Me.fraTextAdjustAmount.ResumeLayout(False)
        CType(Me.TextTrackBarSlider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraGlyphScaling.ResumeLayout(False)
        Me.fraGlyphScaling.PerformLayout()
        Me.GroupBoxFigures.ResumeLayout(False)
        Me.GroupBoxFigures.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TextTrackBarSlider As System.Windows.Forms.TrackBar
    Public WithEvents chkAllowGS As System.Windows.Forms.CheckBox
    Public WithEvents fraGlyphScaling As System.Windows.Forms.GroupBox
    Public WithEvents txtMaxGS As System.Windows.Forms.TextBox
    Public WithEvents txtMinGS As System.Windows.Forms.TextBox
    Public WithEvents lblMinGS As System.Windows.Forms.Label
    Public WithEvents lblMaxGS As System.Windows.Forms.Label
    Friend WithEvents LabelOptionalFigFolder As System.Windows.Forms.Label
    Friend WithEvents TextBoxOptionalFigFolder As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxFigures As System.Windows.Forms.GroupBox
    Public WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents chkExcludeCaptions As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents helpBoxControl1 As HelpSystem.HelpBoxControl
#End Region
End Class
End Namespace
