Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPictureAdjustments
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
        Me.ButtonAdjustPic = New System.Windows.Forms.Button()
        Me.ComboBoxWidth = New System.Windows.Forms.ComboBox()
        Me.LabelX = New System.Windows.Forms.Label()
        Me.ComboBoxHeight = New System.Windows.Forms.ComboBox()
        Me.RadioButtonLines = New System.Windows.Forms.RadioButton()
        Me.CheckBoxMaintainAspectRatio = New System.Windows.Forms.CheckBox()
        Me.LabelHeight = New System.Windows.Forms.Label()
        Me.LabelWidth = New System.Windows.Forms.Label()
        Me.RadioButtonColumns = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExplicit = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPercentage = New System.Windows.Forms.RadioButton()
        Me.ButtonColPosTL = New System.Windows.Forms.Button()
        Me.ButtonColPosTC = New System.Windows.Forms.Button()
        Me.ButtonColPosCL = New System.Windows.Forms.Button()
        Me.ButtonColPosCC = New System.Windows.Forms.Button()
        Me.ButtonColPosBL = New System.Windows.Forms.Button()
        Me.ButtonColPosBC = New System.Windows.Forms.Button()
        Me.ButtonColPosBR = New System.Windows.Forms.Button()
        Me.ButtonColPosCR = New System.Windows.Forms.Button()
        Me.ButtonColPosTR = New System.Windows.Forms.Button()
        Me.CheckBoxFlipHorz = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFlipVert = New System.Windows.Forms.CheckBox()
        Me.RadioButtonWrapColWide = New System.Windows.Forms.RadioButton()
        Me.RadioButtonWrapPic = New System.Windows.Forms.RadioButton()
        Me.PanelImageSize2 = New System.Windows.Forms.Panel()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.PanelImageSize = New System.Windows.Forms.Panel()
        Me.PanelPositionWithinColumn = New System.Windows.Forms.Panel()
        Me.PanelTextWrap = New System.Windows.Forms.Panel()
        Me.PanelManipulateImage = New System.Windows.Forms.Panel()
        Me.CheckBoxRotateCCW = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRotateCW = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.CheckBoxImageSize = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPositionWithinColumn = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTextWrap = New System.Windows.Forms.CheckBox()
        Me.CheckBoxManipulateImage = New System.Windows.Forms.CheckBox()
        Me.PanelCaption = New System.Windows.Forms.Panel()
        Me.RadioButtonHideCaption = New System.Windows.Forms.RadioButton()
        Me.RadioButtonShowCaption = New System.Windows.Forms.RadioButton()
        Me.CheckBoxCaption = New System.Windows.Forms.CheckBox()
        Me.PanelImageSize2.SuspendLayout()
        Me.PanelImageSize.SuspendLayout()
        Me.PanelPositionWithinColumn.SuspendLayout()
        Me.PanelTextWrap.SuspendLayout()
        Me.PanelManipulateImage.SuspendLayout()
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonAdjustPic
        '
        Me.ButtonAdjustPic.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAdjustPic.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAdjustPic.Location = New System.Drawing.Point(2, 546)
        Me.ButtonAdjustPic.Name = "ButtonAdjustPic"
        Me.ButtonAdjustPic.Size = New System.Drawing.Size(222, 37)
        Me.ButtonAdjustPic.TabIndex = 0
        Me.ButtonAdjustPic.Text = "Adjust Picture"
        '
        'ComboBoxWidth
        '
        Me.ComboBoxWidth.FormattingEnabled = True
        Me.ComboBoxWidth.Location = New System.Drawing.Point(42, 59)
        Me.ComboBoxWidth.Margin = New System.Windows.Forms.Padding(0)
        Me.ComboBoxWidth.Name = "ComboBoxWidth"
        Me.ComboBoxWidth.Size = New System.Drawing.Size(81, 21)
        Me.ComboBoxWidth.TabIndex = 2
        '
        'LabelX
        '
        Me.LabelX.Location = New System.Drawing.Point(48, 80)
        Me.LabelX.Margin = New System.Windows.Forms.Padding(0)
        Me.LabelX.Name = "LabelX"
        Me.LabelX.Size = New System.Drawing.Size(73, 18)
        Me.LabelX.TabIndex = 3
        Me.LabelX.Text = "x"
        Me.LabelX.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ComboBoxHeight
        '
        Me.ComboBoxHeight.FormattingEnabled = True
        Me.ComboBoxHeight.Location = New System.Drawing.Point(42, 98)
        Me.ComboBoxHeight.Margin = New System.Windows.Forms.Padding(0)
        Me.ComboBoxHeight.Name = "ComboBoxHeight"
        Me.ComboBoxHeight.Size = New System.Drawing.Size(81, 21)
        Me.ComboBoxHeight.TabIndex = 4
        '
        'RadioButtonLines
        '
        Me.RadioButtonLines.AutoSize = True
        Me.RadioButtonLines.Location = New System.Drawing.Point(7, 106)
        Me.RadioButtonLines.Name = "RadioButtonLines"
        Me.RadioButtonLines.Size = New System.Drawing.Size(71, 24)
        Me.RadioButtonLines.TabIndex = 11
        Me.RadioButtonLines.TabStop = True
        Me.RadioButtonLines.Text = "Lines"
        Me.RadioButtonLines.UseVisualStyleBackColor = True
        '
        'CheckBoxMaintainAspectRatio
        '
        Me.CheckBoxMaintainAspectRatio.Location = New System.Drawing.Point(7, 10)
        Me.CheckBoxMaintainAspectRatio.Name = "CheckBoxMaintainAspectRatio"
        Me.CheckBoxMaintainAspectRatio.Size = New System.Drawing.Size(116, 37)
        Me.CheckBoxMaintainAspectRatio.TabIndex = 10
        Me.CheckBoxMaintainAspectRatio.Text = "Maintain Aspect Ratio"
        Me.CheckBoxMaintainAspectRatio.UseVisualStyleBackColor = True
        '
        'LabelHeight
        '
        Me.LabelHeight.AutoSize = True
        Me.LabelHeight.Location = New System.Drawing.Point(4, 101)
        Me.LabelHeight.Name = "LabelHeight"
        Me.LabelHeight.Size = New System.Drawing.Size(58, 20)
        Me.LabelHeight.TabIndex = 9
        Me.LabelHeight.Text = "Height"
        Me.LabelHeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelWidth
        '
        Me.LabelWidth.AutoSize = True
        Me.LabelWidth.Location = New System.Drawing.Point(4, 62)
        Me.LabelWidth.Name = "LabelWidth"
        Me.LabelWidth.Size = New System.Drawing.Size(52, 20)
        Me.LabelWidth.TabIndex = 8
        Me.LabelWidth.Text = "Width"
        Me.LabelWidth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RadioButtonColumns
        '
        Me.RadioButtonColumns.AutoSize = True
        Me.RadioButtonColumns.Location = New System.Drawing.Point(7, 85)
        Me.RadioButtonColumns.Name = "RadioButtonColumns"
        Me.RadioButtonColumns.Size = New System.Drawing.Size(96, 24)
        Me.RadioButtonColumns.TabIndex = 7
        Me.RadioButtonColumns.TabStop = True
        Me.RadioButtonColumns.Text = "Columns"
        Me.RadioButtonColumns.UseVisualStyleBackColor = True
        '
        'RadioButtonExplicit
        '
        Me.RadioButtonExplicit.AutoSize = True
        Me.RadioButtonExplicit.Location = New System.Drawing.Point(7, 64)
        Me.RadioButtonExplicit.Name = "RadioButtonExplicit"
        Me.RadioButtonExplicit.Size = New System.Drawing.Size(84, 24)
        Me.RadioButtonExplicit.TabIndex = 6
        Me.RadioButtonExplicit.TabStop = True
        Me.RadioButtonExplicit.Text = "Explicit"
        Me.RadioButtonExplicit.UseVisualStyleBackColor = True
        '
        'RadioButtonPercentage
        '
        Me.RadioButtonPercentage.AutoSize = True
        Me.RadioButtonPercentage.Location = New System.Drawing.Point(7, 44)
        Me.RadioButtonPercentage.Name = "RadioButtonPercentage"
        Me.RadioButtonPercentage.Size = New System.Drawing.Size(115, 24)
        Me.RadioButtonPercentage.TabIndex = 5
        Me.RadioButtonPercentage.TabStop = True
        Me.RadioButtonPercentage.Text = "Percentage"
        Me.RadioButtonPercentage.UseVisualStyleBackColor = True
        '
        'ButtonColPosTL
        '
        Me.ButtonColPosTL.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonColPosTL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColPosTL.Location = New System.Drawing.Point(28, 14)
        Me.ButtonColPosTL.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonColPosTL.Name = "ButtonColPosTL"
        Me.ButtonColPosTL.Size = New System.Drawing.Size(56, 37)
        Me.ButtonColPosTL.TabIndex = 8
        Me.ButtonColPosTL.Text = "Top Left"
        Me.ButtonColPosTL.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ButtonColPosTL.UseVisualStyleBackColor = True
        '
        'ButtonColPosTC
        '
        Me.ButtonColPosTC.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonColPosTC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColPosTC.Location = New System.Drawing.Point(83, 14)
        Me.ButtonColPosTC.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonColPosTC.Name = "ButtonColPosTC"
        Me.ButtonColPosTC.Size = New System.Drawing.Size(56, 37)
        Me.ButtonColPosTC.TabIndex = 9
        Me.ButtonColPosTC.Text = "Top Center"
        Me.ButtonColPosTC.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonColPosTC.UseVisualStyleBackColor = True
        '
        'ButtonColPosCL
        '
        Me.ButtonColPosCL.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonColPosCL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColPosCL.Location = New System.Drawing.Point(28, 50)
        Me.ButtonColPosCL.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonColPosCL.Name = "ButtonColPosCL"
        Me.ButtonColPosCL.Size = New System.Drawing.Size(56, 93)
        Me.ButtonColPosCL.TabIndex = 10
        Me.ButtonColPosCL.Text = "Left"
        Me.ButtonColPosCL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonColPosCL.UseVisualStyleBackColor = True
        '
        'ButtonColPosCC
        '
        Me.ButtonColPosCC.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonColPosCC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColPosCC.Location = New System.Drawing.Point(83, 50)
        Me.ButtonColPosCC.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonColPosCC.Name = "ButtonColPosCC"
        Me.ButtonColPosCC.Size = New System.Drawing.Size(56, 93)
        Me.ButtonColPosCC.TabIndex = 11
        Me.ButtonColPosCC.Text = "Center"
        Me.ButtonColPosCC.UseVisualStyleBackColor = True
        '
        'ButtonColPosBL
        '
        Me.ButtonColPosBL.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonColPosBL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColPosBL.Location = New System.Drawing.Point(28, 142)
        Me.ButtonColPosBL.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonColPosBL.Name = "ButtonColPosBL"
        Me.ButtonColPosBL.Size = New System.Drawing.Size(56, 39)
        Me.ButtonColPosBL.TabIndex = 12
        Me.ButtonColPosBL.Text = "Bottom Left"
        Me.ButtonColPosBL.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.ButtonColPosBL.UseVisualStyleBackColor = True
        '
        'ButtonColPosBC
        '
        Me.ButtonColPosBC.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonColPosBC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColPosBC.Location = New System.Drawing.Point(83, 142)
        Me.ButtonColPosBC.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonColPosBC.Name = "ButtonColPosBC"
        Me.ButtonColPosBC.Size = New System.Drawing.Size(56, 39)
        Me.ButtonColPosBC.TabIndex = 13
        Me.ButtonColPosBC.Text = "Bottom Center"
        Me.ButtonColPosBC.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonColPosBC.UseVisualStyleBackColor = True
        '
        'ButtonColPosBR
        '
        Me.ButtonColPosBR.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonColPosBR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColPosBR.Location = New System.Drawing.Point(138, 142)
        Me.ButtonColPosBR.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonColPosBR.Name = "ButtonColPosBR"
        Me.ButtonColPosBR.Size = New System.Drawing.Size(56, 39)
        Me.ButtonColPosBR.TabIndex = 18
        Me.ButtonColPosBR.Text = "Bottom Right"
        Me.ButtonColPosBR.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ButtonColPosBR.UseVisualStyleBackColor = True
        '
        'ButtonColPosCR
        '
        Me.ButtonColPosCR.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonColPosCR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColPosCR.Location = New System.Drawing.Point(138, 50)
        Me.ButtonColPosCR.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonColPosCR.Name = "ButtonColPosCR"
        Me.ButtonColPosCR.Size = New System.Drawing.Size(56, 93)
        Me.ButtonColPosCR.TabIndex = 17
        Me.ButtonColPosCR.Text = "Right"
        Me.ButtonColPosCR.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonColPosCR.UseVisualStyleBackColor = True
        '
        'ButtonColPosTR
        '
        Me.ButtonColPosTR.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonColPosTR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonColPosTR.Location = New System.Drawing.Point(138, 14)
        Me.ButtonColPosTR.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonColPosTR.Name = "ButtonColPosTR"
        Me.ButtonColPosTR.Size = New System.Drawing.Size(56, 37)
        Me.ButtonColPosTR.TabIndex = 16
        Me.ButtonColPosTR.Text = "Top Right"
        Me.ButtonColPosTR.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.ButtonColPosTR.UseVisualStyleBackColor = True
        '
        'CheckBoxFlipHorz
        '
        Me.CheckBoxFlipHorz.AutoSize = True
        Me.CheckBoxFlipHorz.Location = New System.Drawing.Point(14, 14)
        Me.CheckBoxFlipHorz.Name = "CheckBoxFlipHorz"
        Me.CheckBoxFlipHorz.Size = New System.Drawing.Size(140, 24)
        Me.CheckBoxFlipHorz.TabIndex = 14
        Me.CheckBoxFlipHorz.Text = "Flip Horizontal"
        Me.CheckBoxFlipHorz.UseVisualStyleBackColor = True
        '
        'CheckBoxFlipVert
        '
        Me.CheckBoxFlipVert.AutoSize = True
        Me.CheckBoxFlipVert.Location = New System.Drawing.Point(123, 14)
        Me.CheckBoxFlipVert.Name = "CheckBoxFlipVert"
        Me.CheckBoxFlipVert.Size = New System.Drawing.Size(120, 24)
        Me.CheckBoxFlipVert.TabIndex = 15
        Me.CheckBoxFlipVert.Text = "Flip Vertical"
        Me.CheckBoxFlipVert.UseVisualStyleBackColor = True
        '
        'RadioButtonWrapColWide
        '
        Me.RadioButtonWrapColWide.AutoSize = True
        Me.RadioButtonWrapColWide.Location = New System.Drawing.Point(14, 10)
        Me.RadioButtonWrapColWide.Name = "RadioButtonWrapColWide"
        Me.RadioButtonWrapColWide.Size = New System.Drawing.Size(287, 24)
        Me.RadioButtonWrapColWide.TabIndex = 16
        Me.RadioButtonWrapColWide.TabStop = True
        Me.RadioButtonWrapColWide.Text = "Above/Below Picture - jump object"
        Me.RadioButtonWrapColWide.UseVisualStyleBackColor = True
        '
        'RadioButtonWrapPic
        '
        Me.RadioButtonWrapPic.AutoSize = True
        Me.RadioButtonWrapPic.Location = New System.Drawing.Point(14, 32)
        Me.RadioButtonWrapPic.Name = "RadioButtonWrapPic"
        Me.RadioButtonWrapPic.Size = New System.Drawing.Size(255, 24)
        Me.RadioButtonWrapPic.TabIndex = 17
        Me.RadioButtonWrapPic.TabStop = True
        Me.RadioButtonWrapPic.Text = "Around Picture - bounding box"
        Me.RadioButtonWrapPic.UseVisualStyleBackColor = True
        '
        'PanelImageSize2
        '
        Me.PanelImageSize2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelImageSize2.Controls.Add(Me.ButtonReset)
        Me.PanelImageSize2.Controls.Add(Me.RadioButtonLines)
        Me.PanelImageSize2.Controls.Add(Me.RadioButtonColumns)
        Me.PanelImageSize2.Controls.Add(Me.RadioButtonExplicit)
        Me.PanelImageSize2.Controls.Add(Me.RadioButtonPercentage)
        Me.PanelImageSize2.Location = New System.Drawing.Point(130, -1)
        Me.PanelImageSize2.Name = "PanelImageSize2"
        Me.PanelImageSize2.Size = New System.Drawing.Size(91, 141)
        Me.PanelImageSize2.TabIndex = 12
        '
        'ButtonReset
        '
        Me.ButtonReset.Location = New System.Drawing.Point(7, 14)
        Me.ButtonReset.Name = "ButtonReset"
        Me.ButtonReset.Size = New System.Drawing.Size(74, 21)
        Me.ButtonReset.TabIndex = 12
        Me.ButtonReset.Text = "Reset"
        Me.ButtonReset.UseVisualStyleBackColor = True
        '
        'PanelImageSize
        '
        Me.PanelImageSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelImageSize.Controls.Add(Me.CheckBoxMaintainAspectRatio)
        Me.PanelImageSize.Controls.Add(Me.ComboBoxWidth)
        Me.PanelImageSize.Controls.Add(Me.PanelImageSize2)
        Me.PanelImageSize.Controls.Add(Me.LabelX)
        Me.PanelImageSize.Controls.Add(Me.ComboBoxHeight)
        Me.PanelImageSize.Controls.Add(Me.LabelHeight)
        Me.PanelImageSize.Controls.Add(Me.LabelWidth)
        Me.PanelImageSize.Location = New System.Drawing.Point(2, 11)
        Me.PanelImageSize.Name = "PanelImageSize"
        Me.PanelImageSize.Size = New System.Drawing.Size(222, 141)
        Me.PanelImageSize.TabIndex = 21
        '
        'PanelPositionWithinColumn
        '
        Me.PanelPositionWithinColumn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelPositionWithinColumn.Controls.Add(Me.ButtonColPosTC)
        Me.PanelPositionWithinColumn.Controls.Add(Me.ButtonColPosBR)
        Me.PanelPositionWithinColumn.Controls.Add(Me.ButtonColPosCL)
        Me.PanelPositionWithinColumn.Controls.Add(Me.ButtonColPosTL)
        Me.PanelPositionWithinColumn.Controls.Add(Me.ButtonColPosCR)
        Me.PanelPositionWithinColumn.Controls.Add(Me.ButtonColPosCC)
        Me.PanelPositionWithinColumn.Controls.Add(Me.ButtonColPosBL)
        Me.PanelPositionWithinColumn.Controls.Add(Me.ButtonColPosTR)
        Me.PanelPositionWithinColumn.Controls.Add(Me.ButtonColPosBC)
        Me.PanelPositionWithinColumn.Location = New System.Drawing.Point(2, 151)
        Me.PanelPositionWithinColumn.Name = "PanelPositionWithinColumn"
        Me.PanelPositionWithinColumn.Size = New System.Drawing.Size(222, 194)
        Me.PanelPositionWithinColumn.TabIndex = 22
        '
        'PanelTextWrap
        '
        Me.PanelTextWrap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTextWrap.Controls.Add(Me.RadioButtonWrapPic)
        Me.PanelTextWrap.Controls.Add(Me.RadioButtonWrapColWide)
        Me.PanelTextWrap.Location = New System.Drawing.Point(2, 344)
        Me.PanelTextWrap.Name = "PanelTextWrap"
        Me.PanelTextWrap.Size = New System.Drawing.Size(222, 64)
        Me.PanelTextWrap.TabIndex = 23
        '
        'PanelManipulateImage
        '
        Me.PanelManipulateImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelManipulateImage.Controls.Add(Me.CheckBoxRotateCW)
        Me.PanelManipulateImage.Controls.Add(Me.CheckBoxRotateCCW)
        Me.PanelManipulateImage.Controls.Add(Me.CheckBoxFlipHorz)
        Me.PanelManipulateImage.Controls.Add(Me.CheckBoxFlipVert)
        Me.PanelManipulateImage.Location = New System.Drawing.Point(2, 406)
        Me.PanelManipulateImage.Name = "PanelManipulateImage"
        Me.PanelManipulateImage.Size = New System.Drawing.Size(222, 70)
        Me.PanelManipulateImage.TabIndex = 18
        '
        'CheckBoxRotateCCW
        '
        Me.CheckBoxRotateCCW.AutoSize = True
        Me.CheckBoxRotateCCW.Location = New System.Drawing.Point(14, 38)
        Me.CheckBoxRotateCCW.Name = "CheckBoxRotateCCW"
        Me.CheckBoxRotateCCW.Size = New System.Drawing.Size(155, 24)
        Me.CheckBoxRotateCCW.TabIndex = 16
        Me.CheckBoxRotateCCW.Text = "Rotate 90° CCW"
        Me.CheckBoxRotateCCW.UseVisualStyleBackColor = True
        '
        'CheckBoxRotateCW
        '
        Me.CheckBoxRotateCW.AutoSize = True
        Me.CheckBoxRotateCW.Location = New System.Drawing.Point(123, 38)
        Me.CheckBoxRotateCW.Name = "CheckBoxRotateCW"
        Me.CheckBoxRotateCW.Size = New System.Drawing.Size(143, 24)
        Me.CheckBoxRotateCW.TabIndex = 17
        Me.CheckBoxRotateCW.Text = "Rotate 90° CW"
        Me.CheckBoxRotateCW.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'CheckBoxImageSize
        '
        Me.CheckBoxImageSize.AutoSize = True
        Me.CheckBoxImageSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxImageSize.Location = New System.Drawing.Point(6, 5)
        Me.CheckBoxImageSize.Name = "CheckBoxImageSize"
        Me.CheckBoxImageSize.Size = New System.Drawing.Size(88, 17)
        Me.CheckBoxImageSize.TabIndex = 26
        Me.CheckBoxImageSize.Text = "Image Size"
        Me.CheckBoxImageSize.UseVisualStyleBackColor = True
        '
        'CheckBoxPositionWithinColumn
        '
        Me.CheckBoxPositionWithinColumn.AutoSize = True
        Me.CheckBoxPositionWithinColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxPositionWithinColumn.Location = New System.Drawing.Point(6, 145)
        Me.CheckBoxPositionWithinColumn.Name = "CheckBoxPositionWithinColumn"
        Me.CheckBoxPositionWithinColumn.Size = New System.Drawing.Size(156, 17)
        Me.CheckBoxPositionWithinColumn.TabIndex = 27
        Me.CheckBoxPositionWithinColumn.Text = "Position Within Column"
        Me.CheckBoxPositionWithinColumn.UseVisualStyleBackColor = True
        '
        'CheckBoxTextWrap
        '
        Me.CheckBoxTextWrap.AutoSize = True
        Me.CheckBoxTextWrap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxTextWrap.Location = New System.Drawing.Point(6, 337)
        Me.CheckBoxTextWrap.Name = "CheckBoxTextWrap"
        Me.CheckBoxTextWrap.Size = New System.Drawing.Size(85, 17)
        Me.CheckBoxTextWrap.TabIndex = 28
        Me.CheckBoxTextWrap.Text = "Text Wrap"
        Me.CheckBoxTextWrap.UseVisualStyleBackColor = True
        '
        'CheckBoxManipulateImage
        '
        Me.CheckBoxManipulateImage.AutoSize = True
        Me.CheckBoxManipulateImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxManipulateImage.Location = New System.Drawing.Point(6, 401)
        Me.CheckBoxManipulateImage.Name = "CheckBoxManipulateImage"
        Me.CheckBoxManipulateImage.Size = New System.Drawing.Size(126, 17)
        Me.CheckBoxManipulateImage.TabIndex = 29
        Me.CheckBoxManipulateImage.Text = "Manipulate Image"
        Me.CheckBoxManipulateImage.UseVisualStyleBackColor = True
        '
        'PanelCaption
        '
        Me.PanelCaption.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCaption.Controls.Add(Me.RadioButtonHideCaption)
        Me.PanelCaption.Controls.Add(Me.RadioButtonShowCaption)
        Me.PanelCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelCaption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PanelCaption.Location = New System.Drawing.Point(2, 475)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(222, 64)
        Me.PanelCaption.TabIndex = 31
        '
        'RadioButtonHideCaption
        '
        Me.RadioButtonHideCaption.AutoSize = True
        Me.RadioButtonHideCaption.Location = New System.Drawing.Point(14, 36)
        Me.RadioButtonHideCaption.Name = "RadioButtonHideCaption"
        Me.RadioButtonHideCaption.Size = New System.Drawing.Size(86, 17)
        Me.RadioButtonHideCaption.TabIndex = 17
        Me.RadioButtonHideCaption.TabStop = True
        Me.RadioButtonHideCaption.Text = "Hide Caption"
        Me.RadioButtonHideCaption.UseVisualStyleBackColor = True
        '
        'RadioButtonShowCaption
        '
        Me.RadioButtonShowCaption.AutoSize = True
        Me.RadioButtonShowCaption.Location = New System.Drawing.Point(14, 14)
        Me.RadioButtonShowCaption.Name = "RadioButtonShowCaption"
        Me.RadioButtonShowCaption.Size = New System.Drawing.Size(91, 17)
        Me.RadioButtonShowCaption.TabIndex = 16
        Me.RadioButtonShowCaption.TabStop = True
        Me.RadioButtonShowCaption.Text = "Show Caption"
        Me.RadioButtonShowCaption.UseVisualStyleBackColor = True
        '
        'CheckBoxCaption
        '
        Me.CheckBoxCaption.AutoSize = True
        Me.CheckBoxCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxCaption.Location = New System.Drawing.Point(6, 468)
        Me.CheckBoxCaption.Name = "CheckBoxCaption"
        Me.CheckBoxCaption.Size = New System.Drawing.Size(69, 17)
        Me.CheckBoxCaption.TabIndex = 32
        Me.CheckBoxCaption.Text = "Caption"
        Me.CheckBoxCaption.UseVisualStyleBackColor = True
        '
        'FrmPictureAdjustments
        '
        Me.AcceptButton = Me.ButtonAdjustPic
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(227, 587)
        Me.Controls.Add(Me.CheckBoxCaption)
        Me.Controls.Add(Me.CheckBoxManipulateImage)
        Me.Controls.Add(Me.CheckBoxTextWrap)
        Me.Controls.Add(Me.CheckBoxPositionWithinColumn)
        Me.Controls.Add(Me.CheckBoxImageSize)
        Me.Controls.Add(Me.PanelImageSize)
        Me.Controls.Add(Me.ButtonAdjustPic)
        Me.Controls.Add(Me.PanelTextWrap)
        Me.Controls.Add(Me.PanelPositionWithinColumn)
        Me.Controls.Add(Me.PanelManipulateImage)
        Me.Controls.Add(Me.PanelCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmPictureAdjustments"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Picture Adjustments"
        Me.TopMost = True
        Me.PanelImageSize2.ResumeLayout(False)
        Me.PanelImageSize2.PerformLayout()
        Me.PanelImageSize.ResumeLayout(False)
        Me.PanelImageSize.PerformLayout()
        Me.PanelPositionWithinColumn.ResumeLayout(False)
        Me.PanelTextWrap.ResumeLayout(False)
        Me.PanelTextWrap.PerformLayout()
        Me.PanelManipulateImage.ResumeLayout(False)
        Me.PanelManipulateImage.PerformLayout()
        Me.PanelCaption.ResumeLayout(False)
        Me.PanelCaption.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents ButtonAdjustPic As System.Windows.Forms.Button
    Friend WithEvents ComboBoxWidth As System.Windows.Forms.ComboBox
    Friend WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents ComboBoxHeight As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButtonExplicit As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPercentage As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonColumns As System.Windows.Forms.RadioButton
    Friend WithEvents LabelWidth As System.Windows.Forms.Label
    Friend WithEvents LabelHeight As System.Windows.Forms.Label
    Friend WithEvents ButtonColPosTL As System.Windows.Forms.Button
    Friend WithEvents ButtonColPosTC As System.Windows.Forms.Button
    Friend WithEvents ButtonColPosCL As System.Windows.Forms.Button
    Friend WithEvents ButtonColPosCC As System.Windows.Forms.Button
    Friend WithEvents ButtonColPosBL As System.Windows.Forms.Button
    Friend WithEvents ButtonColPosBC As System.Windows.Forms.Button
    Friend WithEvents CheckBoxMaintainAspectRatio As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonLines As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonColPosBR As System.Windows.Forms.Button
    Friend WithEvents ButtonColPosCR As System.Windows.Forms.Button
    Friend WithEvents ButtonColPosTR As System.Windows.Forms.Button
    Friend WithEvents PanelImageSize2 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxFlipHorz As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFlipVert As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonWrapColWide As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonWrapPic As System.Windows.Forms.RadioButton
    Friend WithEvents PanelImageSize As System.Windows.Forms.Panel
    Friend WithEvents PanelPositionWithinColumn As System.Windows.Forms.Panel
    Friend WithEvents PanelTextWrap As System.Windows.Forms.Panel
    Friend WithEvents PanelManipulateImage As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ButtonReset As System.Windows.Forms.Button
    Friend WithEvents CheckBoxImageSize As CheckBox
    Friend WithEvents CheckBoxPositionWithinColumn As CheckBox
    Friend WithEvents CheckBoxTextWrap As CheckBox
    Friend WithEvents CheckBoxManipulateImage As CheckBox
    Friend WithEvents CheckBoxRotateCCW As CheckBox
    Friend WithEvents CheckBoxRotateCW As CheckBox
    Friend WithEvents PanelCaption As Panel
    Friend WithEvents RadioButtonHideCaption As RadioButton
    Friend WithEvents RadioButtonShowCaption As RadioButton
    Friend WithEvents CheckBoxCaption As CheckBox
End Class
End Namespace
