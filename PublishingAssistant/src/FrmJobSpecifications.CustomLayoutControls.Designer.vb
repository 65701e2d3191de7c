Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelppSpacingTitleCenteredChapterMarginTop As LinkLabel
    Friend WithEvents ppFontTitleCenteredChapterSize As TextBox
    Friend WithEvents LabelppSpacingTitleCenteredChapterInterline As LinkLabel
    Friend WithEvents ppSpacingTitleCenteredChapterInterline As TextBox
    Friend WithEvents ppChapterString As TextBox
    Friend WithEvents ppFontTitleCenteredChapterStyle As ComboBox
    Friend WithEvents LabelppFontTitleCenteredChapterSize As LinkLabel
    Friend WithEvents LabelppFontTitleCenteredChapterStyle As LinkLabel
    Friend WithEvents LabelppChapterString As LinkLabel
    Friend WithEvents LocalizationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents AdvancedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents ViewTraceLogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WhatsNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CreateADebugBackupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents CheckForUpdatesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UpdateHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPageCustomLayout As System.Windows.Forms.TabPage
    Friend WithEvents ppStudyBible As System.Windows.Forms.ComboBox
    Friend WithEvents AutomaticallyUpdatePublishingAssistantToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ButtonEditSbLayout As System.Windows.Forms.Button
    Friend WithEvents labelSbPageLayoutDescription As LinkLabel
    Friend WithEvents LabelppRunningHeaderReferenceHandling As LinkLabel
    Friend WithEvents ppHeaderReferenceHandling As ComboBox
    Friend WithEvents LabelppStudyBible As LinkLabel
    Public WithEvents LabelppCustomLayoutComplex As System.Windows.Forms.LinkLabel
    Public WithEvents LabelppCustomLayoutSimple As System.Windows.Forms.LinkLabel
    Friend WithEvents ppCustomLayoutComplex As RadioButton
    Friend WithEvents ppCustomLayoutSimple As RadioButton
    Friend WithEvents LabelCustomLayoutFeaturesRequireCS5 As System.Windows.Forms.Label
    Friend WithEvents ppRunningHeaderNonConsecutiveSeparatorVerseOnly As TextBox
    Friend WithEvents LabelppRunningHeaderNonConsecutiveSeparatorVerseOnly As LinkLabel
    Friend WithEvents ppMarginBottom As TextBox
    Friend WithEvents LabelppMarginBottom As LinkLabel
    Friend WithEvents LabelppMarginTop As LinkLabel
    Friend WithEvents ppMarginTop As TextBox
    Friend WithEvents LabelPageMargins As Label
    Friend WithEvents ppXrefNumbering As ComboBox
    Friend WithEvents ppFnoteNumbering As ComboBox
    Friend WithEvents ppEFnoteNumbering As ComboBox
    Friend WithEvents labelppEFnoteNumbering As LinkLabel
End Class
End Namespace
