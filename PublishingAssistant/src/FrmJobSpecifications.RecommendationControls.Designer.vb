Namespace PublishingAssistant
Partial Class FrmJobSpecifications
    Inherits System.Windows.Forms.Form

    Friend WithEvents LinkLabelASHRecommendNewMargins As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel1ASHRecommendedExpandLeadingB As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel1ASHRecommendNewTopMarginB As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxASHRecommendNewTopMargin As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelASHRecommendNewTopMarginA As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxASHRecommendNewBottomMargin As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelASHRecommendNewBottomMargin As System.Windows.Forms.LinkLabel
    Friend WithEvents ButtonASHApplySettingMargins As System.Windows.Forms.Button
    Friend WithEvents ButtonASHApplySettingReduceLeading As System.Windows.Forms.Button
    Friend WithEvents ButtonASHApplySettingExpandLeading As System.Windows.Forms.Button
    Friend WithEvents ButtonApplyProposedTopMargin As System.Windows.Forms.Button
    Friend WithEvents TextBoxProposedTopMargin As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelProposedTopMargin As System.Windows.Forms.LinkLabel
    Friend WithEvents ButtonBISProposedNoteFramesBottomInsetSpacing As System.Windows.Forms.Button
    Friend WithEvents TextBoxBISProposedNoteFramesBottomInsetSpacing As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelBISProposedNoteFramesBottomInsetSpacing As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxTTMCurrentTopMargin As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelTTMCurrentTopMargin As System.Windows.Forms.LinkLabel
    Friend WithEvents gbASHFootnote As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonASHApplyFootnoteRecommendations As System.Windows.Forms.Button
    Friend WithEvents TextBoxNoteframeRuleLeading As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelNoteframeRuleLeading As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxASHNoteLeading As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelASHNoteLeading As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBoxASHNoteFontsize As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelASHNoteFontsize As System.Windows.Forms.LinkLabel
    Friend WithEvents ppASHNotePercentage As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelppASHNotePercentage As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents ppASHDescenderPadding As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelppASHDescenderPadding As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelppNoteFrameRuleLeading As System.Windows.Forms.LinkLabel
    Friend WithEvents ppNoteFrameRuleLeading As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCurrentBIS As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabelCurrentBIS As System.Windows.Forms.LinkLabel
    Friend WithEvents HelpBoxControlNoteframeBIS As HelpSystem.HelpBoxControl
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents ppPOD As System.Windows.Forms.ComboBox
    Friend WithEvents LabelppPOD As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdPODAdjust As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AdjustJobForPODToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrepareAndSubmitPODBundleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelppPODProvider As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents ppMarginalVersesPoetryMarkers As System.Windows.Forms.ComboBox
    Friend WithEvents LinkLabelppMarginalVersesPoetryMarkers As System.Windows.Forms.LinkLabel
    Friend WithEvents ppMarginalVersesToShow As System.Windows.Forms.ComboBox
    Friend WithEvents LinkLabelppMarginalVersesToShow As System.Windows.Forms.LinkLabel
    Friend WithEvents ppMarginalVersesTextMarker As System.Windows.Forms.TextBox
End Class
End Namespace
