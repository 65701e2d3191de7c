Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLibraryItemsMsgBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ButtonOK As System.Windows.Forms.Button
    Public WithEvents ButtonDontWarnAgain As System.Windows.Forms.Button
    Public WithEvents ButtonNotUsingItem As System.Windows.Forms.Button

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents ButtonPlaceOnPage As System.Windows.Forms.Button

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonDontWarnAgain = New System.Windows.Forms.Button()
        Me.ButtonNotUsingItem = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonPlaceOnPage = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOK.Location = New System.Drawing.Point(287, 109)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(145, 26)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "&OK"
        Me.ButtonOK.UseVisualStyleBackColor = False
        '
        'ButtonDontWarnAgain
        '
        Me.ButtonDontWarnAgain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDontWarnAgain.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonDontWarnAgain.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonDontWarnAgain.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonDontWarnAgain.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDontWarnAgain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonDontWarnAgain.Location = New System.Drawing.Point(287, 45)
        Me.ButtonDontWarnAgain.Name = "ButtonDontWarnAgain"
        Me.ButtonDontWarnAgain.Size = New System.Drawing.Size(145, 26)
        Me.ButtonDontWarnAgain.TabIndex = 1
        Me.ButtonDontWarnAgain.Text = "&Don't Warn Again"
        Me.ButtonDontWarnAgain.UseVisualStyleBackColor = False
        '
        'ButtonNotUsingItem
        '
        Me.ButtonNotUsingItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonNotUsingItem.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonNotUsingItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonNotUsingItem.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonNotUsingItem.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonNotUsingItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonNotUsingItem.Location = New System.Drawing.Point(287, 77)
        Me.ButtonNotUsingItem.Name = "ButtonNotUsingItem"
        Me.ButtonNotUsingItem.Size = New System.Drawing.Size(145, 26)
        Me.ButtonNotUsingItem.TabIndex = 2
        Me.ButtonNotUsingItem.Text = "&Not Using Item"
        Me.ButtonNotUsingItem.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(275, 118)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Label1"
        '
        'ButtonPlaceOnPage
        '
        Me.ButtonPlaceOnPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonPlaceOnPage.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonPlaceOnPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonPlaceOnPage.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.ButtonPlaceOnPage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPlaceOnPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonPlaceOnPage.Location = New System.Drawing.Point(287, 13)
        Me.ButtonPlaceOnPage.Name = "ButtonPlaceOnPage"
        Me.ButtonPlaceOnPage.Size = New System.Drawing.Size(145, 26)
        Me.ButtonPlaceOnPage.TabIndex = 0
        Me.ButtonPlaceOnPage.Text = "&Place Item On Page"
        Me.ButtonPlaceOnPage.UseVisualStyleBackColor = False
        '
        'frmLibraryItemsMsgBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(438, 146)
        Me.Controls.Add(Me.ButtonPlaceOnPage)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonDontWarnAgain)
        Me.Controls.Add(Me.ButtonNotUsingItem)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(93, 315)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLibraryItemsMsgBox"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publishing Assistant"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
