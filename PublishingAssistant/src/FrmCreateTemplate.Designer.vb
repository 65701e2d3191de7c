Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCreateTemplate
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
        Me.ListBoxTemplateFiles = New System.Windows.Forms.ListBox()
        Me.TextBoxTemplateName = New System.Windows.Forms.TextBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonContinue = New System.Windows.Forms.Button()
        Me.TextBoxTemplateSampleImageFile = New System.Windows.Forms.TextBox()
        Me.CheckBoxUseCurrent = New System.Windows.Forms.CheckBox()
        Me.GroupBoxTemplateSampleImageFile = New System.Windows.Forms.GroupBox()
        Me.Browse = New System.Windows.Forms.Button()
        Me.LabelTemplate = New System.Windows.Forms.Label()
        Me.LabelExistingTemplates = New System.Windows.Forms.Label()
        Me.GroupBoxTemplateType = New System.Windows.Forms.GroupBox()
        Me.RadioButtonTemplateBundle = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTemplate = New System.Windows.Forms.RadioButton()
        Me.HelpBoxControl1 = New HelpSystem.HelpBoxControl()
        Me.GroupBoxTemplateSampleImageFile.SuspendLayout()
        Me.GroupBoxTemplateType.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBoxTemplateFiles
        '
        Me.ListBoxTemplateFiles.FormattingEnabled = True
        Me.ListBoxTemplateFiles.ItemHeight = 16
        Me.ListBoxTemplateFiles.Location = New System.Drawing.Point(16, 38)
        Me.ListBoxTemplateFiles.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ListBoxTemplateFiles.Name = "ListBoxTemplateFiles"
        Me.ListBoxTemplateFiles.Size = New System.Drawing.Size(608, 212)
        Me.ListBoxTemplateFiles.TabIndex = 0
        '
        'TextBoxTemplateName
        '
        Me.TextBoxTemplateName.Location = New System.Drawing.Point(111, 258)
        Me.TextBoxTemplateName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxTemplateName.Name = "TextBoxTemplateName"
        Me.TextBoxTemplateName.Size = New System.Drawing.Size(513, 22)
        Me.TextBoxTemplateName.TabIndex = 1
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(519, 727)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(107, 28)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonContinue
        '
        Me.ButtonContinue.Location = New System.Drawing.Point(399, 727)
        Me.ButtonContinue.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonContinue.Name = "ButtonContinue"
        Me.ButtonContinue.Size = New System.Drawing.Size(107, 28)
        Me.ButtonContinue.TabIndex = 4
        Me.ButtonContinue.Text = "Continue"
        Me.ButtonContinue.UseVisualStyleBackColor = True
        '
        'TextBoxTemplateSampleImageFile
        '
        Me.TextBoxTemplateSampleImageFile.Location = New System.Drawing.Point(17, 23)
        Me.TextBoxTemplateSampleImageFile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxTemplateSampleImageFile.Name = "TextBoxTemplateSampleImageFile"
        Me.TextBoxTemplateSampleImageFile.ReadOnly = True
        Me.TextBoxTemplateSampleImageFile.Size = New System.Drawing.Size(464, 22)
        Me.TextBoxTemplateSampleImageFile.TabIndex = 6
        '
        'CheckBoxUseCurrent
        '
        Me.CheckBoxUseCurrent.AutoSize = True
        Me.CheckBoxUseCurrent.Location = New System.Drawing.Point(16, 378)
        Me.CheckBoxUseCurrent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CheckBoxUseCurrent.Name = "CheckBoxUseCurrent"
        Me.CheckBoxUseCurrent.Size = New System.Drawing.Size(393, 21)
        Me.CheckBoxUseCurrent.TabIndex = 7
        Me.CheckBoxUseCurrent.Text = "Include this project's exported InDesign styles (current.txt)"
        Me.CheckBoxUseCurrent.UseVisualStyleBackColor = True
        '
        'GroupBoxTemplateSampleImageFile
        '
        Me.GroupBoxTemplateSampleImageFile.Controls.Add(Me.Browse)
        Me.GroupBoxTemplateSampleImageFile.Controls.Add(Me.TextBoxTemplateSampleImageFile)
        Me.GroupBoxTemplateSampleImageFile.Location = New System.Drawing.Point(16, 418)
        Me.GroupBoxTemplateSampleImageFile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBoxTemplateSampleImageFile.Name = "GroupBoxTemplateSampleImageFile"
        Me.GroupBoxTemplateSampleImageFile.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBoxTemplateSampleImageFile.Size = New System.Drawing.Size(609, 68)
        Me.GroupBoxTemplateSampleImageFile.TabIndex = 8
        Me.GroupBoxTemplateSampleImageFile.TabStop = False
        Me.GroupBoxTemplateSampleImageFile.Text = "Template Sample Image File"
        '
        'Browse
        '
        Me.Browse.Location = New System.Drawing.Point(491, 21)
        Me.Browse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Browse.Name = "Browse"
        Me.Browse.Size = New System.Drawing.Size(107, 28)
        Me.Browse.TabIndex = 7
        Me.Browse.Text = "Browse"
        Me.Browse.UseVisualStyleBackColor = True
        '
        'LabelTemplate
        '
        Me.LabelTemplate.AutoSize = True
        Me.LabelTemplate.Location = New System.Drawing.Point(13, 262)
        Me.LabelTemplate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTemplate.Name = "LabelTemplate"
        Me.LabelTemplate.Size = New System.Drawing.Size(71, 17)
        Me.LabelTemplate.TabIndex = 9
        Me.LabelTemplate.Text = "Template:"
        '
        'LabelExistingTemplates
        '
        Me.LabelExistingTemplates.AutoSize = True
        Me.LabelExistingTemplates.Location = New System.Drawing.Point(16, 18)
        Me.LabelExistingTemplates.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelExistingTemplates.Name = "LabelExistingTemplates"
        Me.LabelExistingTemplates.Size = New System.Drawing.Size(126, 17)
        Me.LabelExistingTemplates.TabIndex = 10
        Me.LabelExistingTemplates.Text = "Existing Templates"
        '
        'GroupBoxTemplateType
        '
        Me.GroupBoxTemplateType.Controls.Add(Me.RadioButtonTemplateBundle)
        Me.GroupBoxTemplateType.Controls.Add(Me.RadioButtonTemplate)
        Me.GroupBoxTemplateType.Location = New System.Drawing.Point(17, 292)
        Me.GroupBoxTemplateType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBoxTemplateType.Name = "GroupBoxTemplateType"
        Me.GroupBoxTemplateType.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBoxTemplateType.Size = New System.Drawing.Size(608, 71)
        Me.GroupBoxTemplateType.TabIndex = 11
        Me.GroupBoxTemplateType.TabStop = False
        '
        'RadioButtonTemplateBundle
        '
        Me.RadioButtonTemplateBundle.AutoSize = True
        Me.RadioButtonTemplateBundle.Location = New System.Drawing.Point(24, 43)
        Me.RadioButtonTemplateBundle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButtonTemplateBundle.Name = "RadioButtonTemplateBundle"
        Me.RadioButtonTemplateBundle.Size = New System.Drawing.Size(577, 21)
        Me.RadioButtonTemplateBundle.TabIndex = 1
        Me.RadioButtonTemplateBundle.Text = "Create Template Bundle [.tb]  (Includes obj styles, changes files, category image" &
    "s, etc.)"
        Me.RadioButtonTemplateBundle.UseVisualStyleBackColor = True
        '
        'RadioButtonTemplate
        '
        Me.RadioButtonTemplate.AutoSize = True
        Me.RadioButtonTemplate.Checked = True
        Me.RadioButtonTemplate.Location = New System.Drawing.Point(24, 15)
        Me.RadioButtonTemplate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RadioButtonTemplate.Name = "RadioButtonTemplate"
        Me.RadioButtonTemplate.Size = New System.Drawing.Size(442, 21)
        Me.RadioButtonTemplate.TabIndex = 0
        Me.RadioButtonTemplate.TabStop = True
        Me.RadioButtonTemplate.Text = "Create Simple Styles Template [.isty]   (Original Template feature)"
        Me.RadioButtonTemplate.UseVisualStyleBackColor = True
        '
        'HelpBoxControl1
        '
        Me.HelpBoxControl1.AllowResizeGuidedForm = False
        Me.HelpBoxControl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HelpBoxControl1.HelpText = ""
        Me.HelpBoxControl1.Location = New System.Drawing.Point(17, 508)
        Me.HelpBoxControl1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.HelpBoxControl1.Name = "HelpBoxControl1"
        Me.HelpBoxControl1.Size = New System.Drawing.Size(607, 212)
        Me.HelpBoxControl1.TabIndex = 2
        '
        'FrmCreateTemplate
        '
        Me.AcceptButton = Me.ButtonContinue
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(641, 759)
        Me.Controls.Add(Me.GroupBoxTemplateType)
        Me.Controls.Add(Me.LabelExistingTemplates)
        Me.Controls.Add(Me.LabelTemplate)
        Me.Controls.Add(Me.GroupBoxTemplateSampleImageFile)
        Me.Controls.Add(Me.CheckBoxUseCurrent)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonContinue)
        Me.Controls.Add(Me.HelpBoxControl1)
        Me.Controls.Add(Me.TextBoxTemplateName)
        Me.Controls.Add(Me.ListBoxTemplateFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FrmCreateTemplate"
        Me.ShowInTaskbar = False
        Me.Text = "Create Template"
        Me.TopMost = True
        Me.GroupBoxTemplateSampleImageFile.ResumeLayout(False)
        Me.GroupBoxTemplateSampleImageFile.PerformLayout()
        Me.GroupBoxTemplateType.ResumeLayout(False)
        Me.GroupBoxTemplateType.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListBoxTemplateFiles As System.Windows.Forms.ListBox
    Friend WithEvents TextBoxTemplateName As System.Windows.Forms.TextBox
    Friend WithEvents HelpBoxControl1 As HelpSystem.HelpBoxControl
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonContinue As System.Windows.Forms.Button
    Friend WithEvents TextBoxTemplateSampleImageFile As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxUseCurrent As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxTemplateSampleImageFile As System.Windows.Forms.GroupBox
    Friend WithEvents Browse As System.Windows.Forms.Button
    Friend WithEvents LabelTemplate As System.Windows.Forms.Label
    Friend WithEvents LabelExistingTemplates As System.Windows.Forms.Label
    Friend WithEvents GroupBoxTemplateType As GroupBox
    Friend WithEvents RadioButtonTemplateBundle As RadioButton
    Friend WithEvents RadioButtonTemplate As RadioButton
End Class
End Namespace
