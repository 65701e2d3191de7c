Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmFileListExplorer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        ListBoxFileList = New ListBox()
        ButtonAddFiles = New Button()
        ButtonRemoveFiles = New Button()
        TableLayoutPanel1 = New TableLayoutPanel()
        OK_Button = New Button()
        Cancel_Button = New Button()
        LabelFileList = New Label()
        TableLayoutPanel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' ListBoxFileList
        ' 
        ListBoxFileList.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left) Or AnchorStyles.Right, AnchorStyles)
        ListBoxFileList.FormattingEnabled = True
        ListBoxFileList.HorizontalScrollbar = True
        ListBoxFileList.Location = New Point(5, 97)
        ListBoxFileList.Name = "ListBoxFileList"
        ListBoxFileList.SelectionMode = SelectionMode.MultiExtended
        ListBoxFileList.Size = New Size(389, 368)
        ListBoxFileList.TabIndex = 1
        ' 
        ' ButtonAddFiles
        ' 
        ButtonAddFiles.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Right, AnchorStyles)
        ButtonAddFiles.Location = New Point(203, 12)
        ButtonAddFiles.Name = "ButtonAddFiles"
        ButtonAddFiles.Size = New Size(188, 23)
        ButtonAddFiles.TabIndex = 2
        ButtonAddFiles.Text = "Add Files To List"
        ButtonAddFiles.UseVisualStyleBackColor = True
        ' 
        ' ButtonRemoveFiles
        ' 
        ButtonRemoveFiles.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Right, AnchorStyles)
        ButtonRemoveFiles.Location = New Point(203, 45)
        ButtonRemoveFiles.Name = "ButtonRemoveFiles"
        ButtonRemoveFiles.Size = New Size(188, 23)
        ButtonRemoveFiles.TabIndex = 3
        ButtonRemoveFiles.Text = "Remove Selected File"
        ButtonRemoveFiles.UseVisualStyleBackColor = True
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Right, AnchorStyles)
        TableLayoutPanel1.ColumnCount = 2
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.Controls.Add(OK_Button, 0, 0)
        TableLayoutPanel1.Controls.Add(Cancel_Button, 1, 0)
        TableLayoutPanel1.Location = New Point(200, 471)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 1
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.Size = New Size(198, 29)
        TableLayoutPanel1.TabIndex = 4
        ' 
        ' OK_Button
        ' 
        OK_Button.Anchor = AnchorStyles.None
        OK_Button.Location = New Point(3, 3)
        OK_Button.Name = "OK_Button"
        OK_Button.Size = New Size(93, 23)
        OK_Button.TabIndex = 0
        OK_Button.Text = "OK"
        ' 
        ' Cancel_Button
        ' 
        Cancel_Button.Anchor = AnchorStyles.None
        Cancel_Button.DialogResult = DialogResult.Cancel
        Cancel_Button.Location = New Point(103, 3)
        Cancel_Button.Name = "Cancel_Button"
        Cancel_Button.Size = New Size(91, 23)
        Cancel_Button.TabIndex = 1
        Cancel_Button.Text = "Cancel"
        ' 
        ' LabelFileList
        ' 
        LabelFileList.AutoSize = True
        LabelFileList.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        LabelFileList.Location = New Point(6, 81)
        LabelFileList.Name = "LabelFileList"
        LabelFileList.Size = New Size(178, 13)
        LabelFileList.TabIndex = 5
        LabelFileList.Text = "Files to be included in backup"
        ' 
        ' FrmFileListExplorer
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(403, 504)
        Controls.Add(LabelFileList)
        Controls.Add(TableLayoutPanel1)
        Controls.Add(ButtonRemoveFiles)
        Controls.Add(ButtonAddFiles)
        Controls.Add(ListBoxFileList)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmFileListExplorer"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Files To Include"
        TopMost = True
        TableLayoutPanel1.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents ListBoxFileList As ListBox
    Friend WithEvents ButtonAddFiles As Button
    Friend WithEvents ButtonRemoveFiles As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents LabelFileList As Label
End Class
End Namespace
