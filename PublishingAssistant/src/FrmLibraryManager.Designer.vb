Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLibraryManager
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
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ButtonResetNotUsingStatus = New System.Windows.Forms.Button()
        Me.ButtonRefreshLibraries = New System.Windows.Forms.Button()
        Me.ButtonResetDontWarnStatus = New System.Windows.Forms.Button()
        Me.GroupBoxAvailableLibraryItems = New System.Windows.Forms.GroupBox()
        Me.ButtonSetDontWarnStatus = New System.Windows.Forms.Button()
        Me.ButtonSetUsingStatus = New System.Windows.Forms.Button()
        Me.GroupBoxUsedLibraryItems = New System.Windows.Forms.GroupBox()
        Me.ButtonGotoItemLocation = New System.Windows.Forms.Button()
        Me.GroupBoxAvailableLibraryItems.SuspendLayout()
        Me.GroupBoxUsedLibraryItems.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonClose
        '
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonClose.Location = New System.Drawing.Point(156, 352)
        Me.ButtonClose.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(124, 28)
        Me.ButtonClose.TabIndex = 6
        Me.ButtonClose.Text = "Close"
        '
        'ButtonResetNotUsingStatus
        '
        Me.ButtonResetNotUsingStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonResetNotUsingStatus.Location = New System.Drawing.Point(17, 21)
        Me.ButtonResetNotUsingStatus.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonResetNotUsingStatus.Name = "ButtonResetNotUsingStatus"
        Me.ButtonResetNotUsingStatus.Size = New System.Drawing.Size(233, 33)
        Me.ButtonResetNotUsingStatus.TabIndex = 4
        Me.ButtonResetNotUsingStatus.Text = "Reset 'Not Using' Status"
        Me.ButtonResetNotUsingStatus.UseVisualStyleBackColor = True
        '
        'ButtonRefreshLibraries
        '
        Me.ButtonRefreshLibraries.Location = New System.Drawing.Point(29, 21)
        Me.ButtonRefreshLibraries.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonRefreshLibraries.Name = "ButtonRefreshLibraries"
        Me.ButtonRefreshLibraries.Size = New System.Drawing.Size(233, 33)
        Me.ButtonRefreshLibraries.TabIndex = 0
        Me.ButtonRefreshLibraries.Text = "Refresh Libraries"
        Me.ButtonRefreshLibraries.UseVisualStyleBackColor = True
        '
        'ButtonResetDontWarnStatus
        '
        Me.ButtonResetDontWarnStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonResetDontWarnStatus.Location = New System.Drawing.Point(17, 97)
        Me.ButtonResetDontWarnStatus.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonResetDontWarnStatus.Name = "ButtonResetDontWarnStatus"
        Me.ButtonResetDontWarnStatus.Size = New System.Drawing.Size(233, 33)
        Me.ButtonResetDontWarnStatus.TabIndex = 3
        Me.ButtonResetDontWarnStatus.Text = "Reset 'Don't Warn' Status"
        Me.ButtonResetDontWarnStatus.UseVisualStyleBackColor = True
        '
        'GroupBoxAvailableLibraryItems
        '
        Me.GroupBoxAvailableLibraryItems.Controls.Add(Me.ButtonSetDontWarnStatus)
        Me.GroupBoxAvailableLibraryItems.Controls.Add(Me.ButtonSetUsingStatus)
        Me.GroupBoxAvailableLibraryItems.Controls.Add(Me.ButtonResetDontWarnStatus)
        Me.GroupBoxAvailableLibraryItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxAvailableLibraryItems.Location = New System.Drawing.Point(12, 71)
        Me.GroupBoxAvailableLibraryItems.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxAvailableLibraryItems.Name = "GroupBoxAvailableLibraryItems"
        Me.GroupBoxAvailableLibraryItems.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxAvailableLibraryItems.Size = New System.Drawing.Size(268, 148)
        Me.GroupBoxAvailableLibraryItems.TabIndex = 8
        Me.GroupBoxAvailableLibraryItems.TabStop = False
        Me.GroupBoxAvailableLibraryItems.Text = "Available Library Items"
        '
        'ButtonSetDontWarnStatus
        '
        Me.ButtonSetDontWarnStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSetDontWarnStatus.Location = New System.Drawing.Point(17, 59)
        Me.ButtonSetDontWarnStatus.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonSetDontWarnStatus.Name = "ButtonSetDontWarnStatus"
        Me.ButtonSetDontWarnStatus.Size = New System.Drawing.Size(233, 33)
        Me.ButtonSetDontWarnStatus.TabIndex = 2
        Me.ButtonSetDontWarnStatus.Text = "Set 'Don't Warn' Status"
        Me.ButtonSetDontWarnStatus.UseVisualStyleBackColor = True
        '
        'ButtonSetUsingStatus
        '
        Me.ButtonSetUsingStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSetUsingStatus.Location = New System.Drawing.Point(17, 21)
        Me.ButtonSetUsingStatus.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonSetUsingStatus.Name = "ButtonSetUsingStatus"
        Me.ButtonSetUsingStatus.Size = New System.Drawing.Size(233, 33)
        Me.ButtonSetUsingStatus.TabIndex = 1
        Me.ButtonSetUsingStatus.Text = "Set 'Not Using' Status"
        Me.ButtonSetUsingStatus.UseVisualStyleBackColor = True
        '
        'GroupBoxUsedLibraryItems
        '
        Me.GroupBoxUsedLibraryItems.Controls.Add(Me.ButtonGotoItemLocation)
        Me.GroupBoxUsedLibraryItems.Controls.Add(Me.ButtonResetNotUsingStatus)
        Me.GroupBoxUsedLibraryItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxUsedLibraryItems.Location = New System.Drawing.Point(12, 240)
        Me.GroupBoxUsedLibraryItems.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxUsedLibraryItems.Name = "GroupBoxUsedLibraryItems"
        Me.GroupBoxUsedLibraryItems.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBoxUsedLibraryItems.Size = New System.Drawing.Size(268, 106)
        Me.GroupBoxUsedLibraryItems.TabIndex = 9
        Me.GroupBoxUsedLibraryItems.TabStop = False
        Me.GroupBoxUsedLibraryItems.Text = "Used Library Items"
        '
        'ButtonGotoItemLocation
        '
        Me.ButtonGotoItemLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonGotoItemLocation.Location = New System.Drawing.Point(17, 59)
        Me.ButtonGotoItemLocation.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ButtonGotoItemLocation.Name = "ButtonGotoItemLocation"
        Me.ButtonGotoItemLocation.Size = New System.Drawing.Size(233, 33)
        Me.ButtonGotoItemLocation.TabIndex = 5
        Me.ButtonGotoItemLocation.Text = "Go to Item Location"
        Me.ButtonGotoItemLocation.UseVisualStyleBackColor = True
        '
        'frmLibraryManager
        '
        Me.AcceptButton = Me.ButtonClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(293, 388)
        Me.Controls.Add(Me.GroupBoxUsedLibraryItems)
        Me.Controls.Add(Me.GroupBoxAvailableLibraryItems)
        Me.Controls.Add(Me.ButtonRefreshLibraries)
        Me.Controls.Add(Me.ButtonClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "frmLibraryManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Library Manager"
        Me.TopMost = True
        Me.GroupBoxAvailableLibraryItems.ResumeLayout(False)
        Me.GroupBoxUsedLibraryItems.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonClose As Button
    Friend WithEvents ButtonResetNotUsingStatus As Button
    Friend WithEvents ButtonRefreshLibraries As Button
    Friend WithEvents ButtonResetDontWarnStatus As Button
    Friend WithEvents GroupBoxAvailableLibraryItems As GroupBox
    Friend WithEvents ButtonSetDontWarnStatus As Button
    Friend WithEvents ButtonSetUsingStatus As Button
    Friend WithEvents GroupBoxUsedLibraryItems As GroupBox
    Friend WithEvents ButtonGotoItemLocation As Button
End Class
End Namespace
