Namespace PublishingAssistant
Partial Class FrmPublishingAssistant
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuStrip1 As ToolStripEx
    Friend WithEvents MenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripParas As ToolStripEx
    Friend WithEvents ToolStripButtonParaShrink As ToolStripButtonEx
    Friend WithEvents ToolStripButtonParaExpand As ToolStripButtonEx
    Friend WithEvents ToolStripButtonParaReset As ToolStripButtonEx
    Friend WithEvents ToolStripCols As ToolStripEx
    Friend WithEvents ToolStripButtonColShrink As ToolStripButtonEx
    Friend WithEvents ToolStripButtonColExpand As ToolStripButtonEx
    Friend WithEvents ToolStripButtonColReset As ToolStripButtonEx
    Friend WithEvents ToolStripPages As ToolStripEx
    Friend WithEvents ToolStripButtonPageShrink As ToolStripButtonEx
    Friend WithEvents ToolStripButtonPageExpand As ToolStripButtonEx
    Friend WithEvents ToolStripButtonPageReset As ToolStripButtonEx
    Friend WithEvents ToolStripAdjust As ToolStripEx
    Friend WithEvents ToolStripButtonAdjustAll As ToolStripButtonEx
    Friend WithEvents ToolStripValidate As ToolStripEx
    Friend WithEvents ToolStripUpdateHeader As ToolStripEx
    Friend WithEvents ToolStripButtonUpdateHeaderPage As ToolStripButtonEx
    Friend WithEvents ToolStripButtonUpdateHeaderAll As ToolStripButtonEx
    Friend WithEvents ToolStripRule As ToolStripEx
    Friend WithEvents ToolStripButtonRebuildRulePg As ToolStripButtonEx
    Friend WithEvents ToolStripButtonRebuildRuleAll As ToolStripButtonEx
    Friend WithEvents ToolStripAddPage As ToolStripEx
    Friend WithEvents ToolStripButtonAddPage As ToolStripButtonEx
    Friend WithEvents ToolStripButtonAddAllPages As ToolStripButtonEx
    Friend WithEvents ToolStripImportPic As ToolStripEx
    Friend WithEvents ToolStripButtonImportPic As ToolStripButtonEx
    Friend WithEvents ToolStripStudyBible As ToolStripEx
    Friend WithEvents CreateDiglotWhiteSpaceReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewIgnoredProblemsLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReportAProblemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemMinimize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonAdjustPage As ToolStripButtonEx
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IncreaseSizeOfPicture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DecreaseSizeOfPicture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdjustPicturesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
