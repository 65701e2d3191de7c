Imports JetBrains.Annotations

Namespace PublishingAssistant
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPublishingAssistant
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
    Friend WithEvents HighlightViolationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetermineInDesignFileVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditDocumentMetadataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProduceAugmentedRealityJSONToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RevertJobToPrePA5StateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetIllustrationTagsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReleaseStageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents uiReleaseStageNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents uiReleaseStageBeta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateFigureReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditAllChangesFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The field name and its separator type are used as declared; handlers elsewhere refer to this
    ''' name.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditChangestxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditUndoChangestxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditFinalChangestxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditHeaderChangestxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditCaptionChangestxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrepareAndSubmitPODBundleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JobSettingsandAdjustmentOverridesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
    Friend WithEvents ToolStripExMarginalVerses As ToolStripEx
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
    Friend WithEvents ToolStripButtonExMarginalVerses As ToolStripButtonEx
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
#Disable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
    Friend WithEvents ToolStripButtonExMarginalVersesAll As ToolStripButtonEx
#Enable Warning BC40005 ' Sub, Function, or Operator not CLS-compliant
    Friend WithEvents ThrowExceptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportPA5xJobToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyJobToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenJobToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreJobSafeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenInDesignToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateEmailAddressToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
