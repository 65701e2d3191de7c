Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmChapterVerse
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

    Friend WithEvents LabelChapter As System.Windows.Forms.Label
    Friend WithEvents LabelVerse As System.Windows.Forms.Label
    Friend WithEvents TextBoxChapter As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxVerse As System.Windows.Forms.TextBox
    Friend WithEvents ButtonGoTo As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LabelChapter = New System.Windows.Forms.Label()
        Me.LabelVerse = New System.Windows.Forms.Label()
        Me.TextBoxChapter = New System.Windows.Forms.TextBox()
        Me.TextBoxVerse = New System.Windows.Forms.TextBox()
        Me.ButtonGoTo = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelChapter
        '
        Me.LabelChapter.Location = New System.Drawing.Point(19, 15)
        Me.LabelChapter.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelChapter.Name = "LabelChapter"
        Me.LabelChapter.Size = New System.Drawing.Size(91, 28)
        Me.LabelChapter.TabIndex = 0
        Me.LabelChapter.Text = "&Chapter"
        Me.LabelChapter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVerse
        '
        Me.LabelVerse.Location = New System.Drawing.Point(123, 15)
        Me.LabelVerse.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelVerse.Name = "LabelVerse"
        Me.LabelVerse.Size = New System.Drawing.Size(85, 28)
        Me.LabelVerse.TabIndex = 2
        Me.LabelVerse.Text = "&Verse"
        Me.LabelVerse.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxChapter
        '
        Me.TextBoxChapter.Location = New System.Drawing.Point(19, 39)
        Me.TextBoxChapter.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxChapter.Name = "TextBoxChapter"
        Me.TextBoxChapter.Size = New System.Drawing.Size(92, 22)
        Me.TextBoxChapter.TabIndex = 1
        '
        'TextBoxVerse
        '
        Me.TextBoxVerse.Location = New System.Drawing.Point(123, 39)
        Me.TextBoxVerse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxVerse.Name = "TextBoxVerse"
        Me.TextBoxVerse.Size = New System.Drawing.Size(87, 22)
        Me.TextBoxVerse.TabIndex = 2
        '
        'ButtonGoTo
        '
        Me.ButtonGoTo.Location = New System.Drawing.Point(235, 15)
        Me.ButtonGoTo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonGoTo.Name = "ButtonGoTo"
        Me.ButtonGoTo.Size = New System.Drawing.Size(125, 28)
        Me.ButtonGoTo.TabIndex = 3
        Me.ButtonGoTo.Text = "&Go To"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(235, 50)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(125, 28)
        Me.ButtonCancel.TabIndex = 4
        Me.ButtonCancel.Text = "&Cancel"
        '
        'frmChapterVerse
        '
        Me.AcceptButton = Me.ButtonGoTo
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(375, 90)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonGoTo)
        Me.Controls.Add(Me.TextBoxVerse)
        Me.Controls.Add(Me.TextBoxChapter)
        Me.Controls.Add(Me.LabelVerse)
        Me.Controls.Add(Me.LabelChapter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChapterVerse"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Go To Chapter / Verse"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
